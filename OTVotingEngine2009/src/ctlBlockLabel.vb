Option Strict Off
Option Explicit On

''' <summary>
''' A block of the flowchart editor's palette: dragged onto the flowchart it adds a block of the
''' kind its Tag (a ProgID) names. It takes the place of its hidden placeholder label and follows it.
''' </summary>
Friend Class ctlBlockLabel
    Inherits Label

    Private WithEvents moPlace As Label

    Public Sub New()
        BorderStyle = BorderStyle.FixedSingle
        TextAlign = ContentAlignment.MiddleCenter
    End Sub

    Public Sub SetControlSize(ByVal lblPlace As Label)
        moPlace = lblPlace
        lblPlace.Parent.Controls.Add(Me)
        BringToFront()
        moPlace_Moved(lblPlace, EventArgs.Empty)
    End Sub

    Private Sub moPlace_Moved(ByVal sender As Object, ByVal e As EventArgs) Handles moPlace.LocationChanged, moPlace.SizeChanged
        Bounds = moPlace.Bounds
    End Sub

End Class
