Option Strict Off
Option Explicit On

''' <summary>
''' The program's mouse cursor (modMain.goMouse): Busy shows the wait cursor until the matching
''' Done; Reset ends every pending Busy. Dragging and DropSupported give the drag cursors.
''' </summary>
Public Class CBusy
    Implements ObroVia.INSMouse

    Private mnBusy As Integer
    Private mbDragging As Boolean
    Private mbDropSupported As Boolean = True

    Public Sub Busy() Implements ObroVia.INSMouse.Busy
        mnBusy += 1
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Sub Done() Implements ObroVia.INSMouse.Done
        If mnBusy > 0 Then mnBusy -= 1
        If mnBusy = 0 Then ShowCursor()
    End Sub

    Public Sub Reset() Implements ObroVia.INSMouse.Reset
        mnBusy = 0
        ShowCursor()
    End Sub

    Public Property Dragging() As Boolean Implements ObroVia.INSMouse.Dragging
        Get
            Return mbDragging
        End Get
        Set(ByVal bValue As Boolean)
            mbDragging = bValue
            If mnBusy = 0 Then ShowCursor()
        End Set
    End Property

    ''' <summary>
    ''' While dragging: whether the place under the mouse takes the drop.
    ''' </summary>
    Public Property DropSupported() As Boolean Implements ObroVia.INSMouse.DropSupported
        Get
            Return mbDropSupported
        End Get
        Set(ByVal bValue As Boolean)
            mbDropSupported = bValue
            If mnBusy = 0 Then ShowCursor()
        End Set
    End Property

    Private Sub ShowCursor()
        If Not mbDragging Then
            Cursor.Current = Cursors.Default
        Else
            Cursor.Current = If(mbDropSupported, Cursors.Hand, Cursors.No)
        End If
    End Sub

End Class
