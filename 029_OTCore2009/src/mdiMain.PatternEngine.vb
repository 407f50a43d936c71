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

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

End Class
