Option Strict On
Option Explicit On

Imports ObroVia
Imports ObroVia.modOTError

Partial Public Class mdiMain

    ''' <summary>
    ''' Strategy > Pattern Engine opens the pattern manager (009's CPatternTool, held as goPatternTool).
    ''' </summary>
    Private Sub mnuPatternEngine_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPatternEngine.Click
        Dim sNativeStack As String = String.Empty

        Try
            If OTPatternEngine2009.goPatternTool Is Nothing Then OTPatternEngine2009.goPatternTool = New OTPatternEngine2009.CPatternTool
            OTPatternEngine2009.goPatternTool.LoadPatternManager(Nothing, Nothing)
            ' On the open profile's first symbol (the symbol list's entry of that name, whatever its type), daily.
            Dim asSymbols() As String = ProfileSymbols()
            Dim tSymbol As New tSymbol
            Dim oDP As IOTDP = Nothing
            For Each nType As enuSymbolType In [Enum].GetValues(GetType(enuSymbolType))
                If oDP Is Nothing AndAlso nType > 0 AndAlso asSymbols.Length > 0 Then oDP = ObroVel.modMain.goDPMgr.GetDPEx(asSymbols(0), "", "", nType, tSymbol, enuPeriodicity.Daily, 1, False)
            Next
            If oDP IsNot Nothing Then OTPatternEngine2009.goPatternTool.AnalyzePatternForSymbol(ObroVel.modMain.goDPMgr.GetSymbolObject(oDP), DirectCast(oDP, CNSDPBase), ObroVel.modMain.goIndiLib, enuPeriodicity.Daily, 1)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

End Class
