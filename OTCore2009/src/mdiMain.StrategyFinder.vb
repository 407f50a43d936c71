' Strategy > Strategy Finder creates a new strategy finder object and displays it, logging any
' exception the native-exception filter accepts.
Option Strict On
Option Explicit On

Imports ObroVia
Imports ObroVia.modOTError

Partial Public Class mdiMain

    Private Sub mnuStrategyFinder_Click(sender As Object, e As EventArgs) Handles mnuStrategyFinder.Click
        Const FUNC_NAME As String = "mnuStrategyFinder_Click"

        ' Starts empty, so the logged native section stays blank unless the filter fills it.
        Dim sNativeStack As String = String.Empty

        Try
            Dim efForm As OTStrategyWizard2009.CStrategyFinderLib

            efForm = New OTStrategyWizard2009.CStrategyFinderLib()
            efForm.Display()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' Only exceptions the filter accepts reach this line; others pass to the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub
End Class
