Option Strict Off
Option Explicit On

''' <summary>
''' A mouse hook over the program's own windows: while installed, the mouse events of every open
''' form and its controls (all but the window given to Capture) are raised again with screen
''' coordinates, the form under the mouse as sender. A system-wide hook needs user32, which isn't here.
''' </summary>
Public Class CWindowsHook

    Public Event MouseDown(ByVal sender As Object, ByVal e As CMouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As CMouseEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As CMouseEventArgs)

    ''' <summary>
    ''' Handed on to each CMouseEventArgs raised.
    ''' </summary>
    Public Property Handled As Boolean
    ''' <summary>
    ''' True while a region is dragged, False while a whole window is picked.
    ''' </summary>
    Public Property Region As Boolean

    Private mnCaptureWindow As Integer
    Private moClipWindow As IntPtr
    Private moPen As Pen
    Private moFramed As Form
    Private moCursor As Cursor = Cursors.Default
    Private ReadOnly mcolHooked As New List(Of Control)

    ''' <summary>
    ''' The window that starts the capture: its own mouse events are not reported.
    ''' </summary>
    Public Sub Capture(ByVal hWnd As Integer)
        mnCaptureWindow = hWnd
    End Sub

    ''' <summary>
    ''' Starts reporting the mouse events of the program's open forms.
    ''' </summary>
    Public Sub Install()
        Uninstall()
        For Each oForm As Form In Application.OpenForms
            If oForm.Handle.ToInt32 <> mnCaptureWindow Then Hook(oForm)
        Next
    End Sub

    Public Sub Uninstall()
        For Each oCtrl As Control In mcolHooked
            RemoveHandler oCtrl.MouseDown, AddressOf OnMouseDown
            RemoveHandler oCtrl.MouseMove, AddressOf OnMouseMove
            RemoveHandler oCtrl.MouseUp, AddressOf OnMouseUp
            oCtrl.Cursor = Nothing
        Next
        mcolHooked.Clear()
        moCursor = Cursors.Default
        Unframe()
    End Sub

    ''' <summary>
    ''' The window picked is framed with the brush, except the window given here.
    ''' </summary>
    Public Sub BeforeClipRegion(ByVal hWnd As IntPtr)
        moClipWindow = hWnd
    End Sub

    Public Sub CreateBrush()
        moPen = New Pen(Color.Red, 3)
    End Sub

    Public Sub SetTargetCur()
        SetCursor(Cursors.Hand)
    End Sub

    Public Sub SetCrossCur()
        SetCursor(Cursors.Cross)
    End Sub

    Private Sub SetCursor(ByVal oCursor As Cursor)
        moCursor = oCursor
        For Each oCtrl As Control In mcolHooked
            oCtrl.Cursor = oCursor
        Next
    End Sub

    Private Sub Hook(ByVal oCtrl As Control)
        AddHandler oCtrl.MouseDown, AddressOf OnMouseDown
        AddHandler oCtrl.MouseMove, AddressOf OnMouseMove
        AddHandler oCtrl.MouseUp, AddressOf OnMouseUp
        oCtrl.Cursor = moCursor
        mcolHooked.Add(oCtrl)
        For Each oChild As Control In oCtrl.Controls
            Hook(oChild)
        Next
    End Sub

    ''' <summary>
    ''' The event again, at the screen point.
    ''' </summary>
    Private Function ScreenArgs(ByVal sender As Object, ByVal e As MouseEventArgs) As CMouseEventArgs
        Dim ptScreen As Point = CType(sender, Control).PointToScreen(e.Location)
        ScreenArgs = New CMouseEventArgs(e.Button, e.Clicks, ptScreen.X, ptScreen.Y, e.Delta)
        ScreenArgs.Handled = Handled
    End Function

    ''' <summary>
    ''' The form under the mouse.
    ''' </summary>
    Private Shared Function FormOf(ByVal sender As Object) As Form
        Return If(TypeOf sender Is Form, CType(sender, Form), CType(sender, Control).FindForm())
    End Function

    Private Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent MouseDown(FormOf(sender), ScreenArgs(sender, e))
    End Sub

    Private Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim oForm As Form = FormOf(sender)
        If moPen IsNot Nothing AndAlso Not Region AndAlso oForm IsNot Nothing AndAlso oForm.Handle <> moClipWindow Then
            If oForm IsNot moFramed Then Unframe()
            moFramed = oForm
            Using oGraphics As Graphics = oForm.CreateGraphics()
                oGraphics.DrawRectangle(moPen, 0, 0, oForm.ClientSize.Width - 1, oForm.ClientSize.Height - 1)
            End Using
        End If
        RaiseEvent MouseMove(oForm, ScreenArgs(sender, e))
    End Sub

    ''' <summary>
    ''' The window framed last is drawn again without the frame.
    ''' </summary>
    Private Sub Unframe()
        If moFramed IsNot Nothing AndAlso Not moFramed.IsDisposed Then moFramed.Invalidate(True)
        moFramed = Nothing
    End Sub

    Private Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        RaiseEvent MouseUp(FormOf(sender), ScreenArgs(sender, e))
    End Sub

End Class
