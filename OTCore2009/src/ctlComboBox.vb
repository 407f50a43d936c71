Option Strict Off
Option Explicit On

''' <summary>
''' A combo box that tells its form when the user presses Enter in it (EnterEntered), so a typed
''' entry can be accepted like a click on the form's default button.
''' </summary>
Public Class ctlComboBox
    Inherits ComboBox

    Public Event EnterEntered(ByVal sender As Object, ByVal e As EventArgs)

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Enter Then RaiseEvent EnterEntered(Me, EventArgs.Empty)
    End Sub

End Class
