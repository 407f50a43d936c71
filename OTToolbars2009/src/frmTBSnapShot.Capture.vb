Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The capture itself: the hook reports the mouse over the program's windows; a click on a window
''' takes that window, a drag takes the region of the screen it spans. The image is saved with the
''' newest ones (SaveImage) and sent to SWLive when the INI says so.
''' </summary>
Partial Friend Class frmTBSnapShot

    Private Sub moWindowsHook_MouseDown(ByVal sender As Object, ByVal e As OTWindowsHook2009.CMouseEventArgs)
        mPrevPt = New Point(e.X, e.Y)
        mCurPt = mPrevPt
    End Sub

    Private Sub moWindowsHook_MouseMove(ByVal sender As Object, ByVal e As OTWindowsHook2009.CMouseEventArgs)
        If Not mbRegion OrElse e.Button <> MouseButtons.Left Then Exit Sub
        ControlPaint.DrawReversibleFrame(ReArrangeRect(), Color.Black, FrameStyle.Dashed)
        mCurPt = New Point(e.X, e.Y)
        ControlPaint.DrawReversibleFrame(ReArrangeRect(), Color.Black, FrameStyle.Dashed)
    End Sub

    Private Sub moWindowsHook_MouseUp(ByVal sender As Object, ByVal e As OTWindowsHook2009.CMouseEventArgs)
        Dim sProcName As String = String.Empty

        Try
            moWindowsHook.Uninstall()
            If mbRegion Then
                mCurPt = New Point(e.X, e.Y)
                mtRect = ReArrangeRect()
                If mtRect.Width = 0 OrElse mtRect.Height = 0 Then
                    If Not gbAutoTesting Then MsgBox(TL("Drag the mouse over the region to capture."), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Else
                ' The window as it shows on the screen (Mono's DrawToBitmap leaves out its controls).
                Dim frm As Form = CType(sender, Form)
                mtRect = If(frm.Parent Is Nothing, frm.Bounds, frm.Parent.RectangleToScreen(frm.Bounds))
            End If
            moImage = New Bitmap(mtRect.Width, mtRect.Height)
            Using oGraphics As Graphics = Graphics.FromImage(moImage)
                oGraphics.CopyFromScreen(mtRect.Location, Point.Empty, mtRect.Size)
            End Using
            mbImageCaptured = True

            SaveImage(moImage)
            If CBool(goIni.LoadData(INI_SECT_SCREENCAPTURE, INI_ITEM_IMGTOOMNINET, True)) Then SendImgToSWLive(moImage)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub

End Class
