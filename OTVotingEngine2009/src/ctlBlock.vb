Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' A block on the flowchart: its ID and description, where its line connects, its level among
''' its siblings, and in the vote probe the signals it gave. Its menu deletes, copies and pastes.
''' </summary>
Friend Class ctlBlock
    Inherits UserControl

    ''' <summary>
    ''' The top label shows the unique ID, and the description label fills the rest of the block.
    ''' </summary>
    Friend WithEvents lblType As New Label
    Friend WithEvents lblDescription As New Label

    ''' <summary>
    ''' These are raised only from the context menu that Initialize builds; the form holding the
    ''' block decides what deleting, copying and pasting do.
    ''' </summary>
    Public Event DeleteBlock(ByVal oBlock As ctlBlock)
    Public Event CopyBlock(ByVal oBlock As ctlBlock)
    Public Event PasteBlock()

    ''' <summary>
    ''' The point where the connecting line meets this block, measured from the block and taken from
    ''' Initialize's oConnectTo.
    ''' </summary>
    Public Property ConnectOffsetX As Integer
    Public Property ConnectOffsetY As Integer
    Public Property Level As Integer
    Public Property FirstSignal As enuSignals
    Public Property SecondSignal As enuSignals
    ''' <summary>
    ''' The button of the last press on the block or either label, so MouseDown handlers can tell
    ''' which button began the gesture.
    ''' </summary>
    Public Property LastMouseButton As MouseButtons

    Public Sub New()
        BorderStyle = BorderStyle.FixedSingle
        BackColor = Color.White
        lblType.Dock = DockStyle.Top
        lblType.TextAlign = ContentAlignment.MiddleCenter
        lblDescription.Dock = DockStyle.Fill
        lblDescription.TextAlign = ContentAlignment.TopCenter
        ' lblDescription is added first and lblType last, so the Top-docked label takes its strip
        ' first and the Fill label takes what is left.
        Controls.Add(lblDescription)
        Controls.Add(lblType)
    End Sub

    ''' <summary>
    ''' Name is set to the unique ID, which the form uses to look up the block's tree node and
    ''' strategy block. Without bEditMode no context menu is made.
    ''' </summary>
    Public Sub Initialize(ByVal sUniqueID As String, ByVal sDescription As String, ByVal oConnectTo As Point, ByVal nLevel As Integer, ByVal bEditMenu As Boolean)
        Name = sUniqueID
        lblType.Text = sUniqueID
        lblDescription.Text = sDescription
        ConnectOffsetX = oConnectTo.X
        ConnectOffsetY = oConnectTo.Y
        Level = nLevel
        If bEditMenu Then
            ContextMenu = New ContextMenu
            ContextMenu.MenuItems.Add(TL("&Delete"), Sub() RaiseEvent DeleteBlock(Me))
            ContextMenu.MenuItems.Add(TL("&Copy"), Sub() RaiseEvent CopyBlock(Me))
            ContextMenu.MenuItems.Add(TL("&Paste"), Sub() RaiseEvent PasteBlock())
        End If
    End Sub

    ''' <summary>
    ''' The button is recorded before the base raises MouseDown, so handlers of that event already
    ''' see it.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        LastMouseButton = e.Button
        MyBase.OnMouseDown(e)
    End Sub

    ' The labels fill the block: what the mouse does on them, it does on the block.
    Private Sub Label_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblType.MouseDown, lblDescription.MouseDown
        OnMouseDown(ToBlock(sender, e))
    End Sub

    Private Sub Label_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblType.MouseMove, lblDescription.MouseMove
        OnMouseMove(ToBlock(sender, e))
    End Sub

    Private Sub Label_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblType.MouseUp, lblDescription.MouseUp
        OnMouseUp(ToBlock(sender, e))
    End Sub

    Private Sub Label_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblType.DoubleClick, lblDescription.DoubleClick
        OnDoubleClick(e)
    End Sub

    ''' <summary>
    ''' Shifts label coordinates by the label's place in the block. For example, a press at (5, 3)
    ''' on a label whose Top is 20 reaches the block as (5, 23).
    ''' </summary>
    Private Function ToBlock(ByVal oLabel As Control, ByVal e As MouseEventArgs) As MouseEventArgs
        Return New MouseEventArgs(e.Button, e.Clicks, e.X + oLabel.Left, e.Y + oLabel.Top, e.Delta)
    End Function

End Class
