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
            Dim oDP As IOTDP = Nothing
            If asSymbols.Length > 0 Then oDP = ObroVel.modMain.goDPMgr.GetDPEx(asSymbols(0), "", "", enuSymbolType.stNONE, New tSymbol, enuPeriodicity.Daily, 1, False)
            If oDP IsNot Nothing Then OTPatternEngine2009.goPatternTool.AnalyzePatternForSymbol(ObroVel.modMain.goDPMgr.GetSymbolObject(oDP), DirectCast(oDP, CNSDPBase), ObroVel.modMain.goIndiLib, enuPeriodicity.Daily, 1)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

End Class
