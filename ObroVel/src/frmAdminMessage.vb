''' <summary>
''' Shows the administrator's message that the gateway sends with a login.
''' </summary>
Public Class frmAdminMessage
    Inherits ObroVia.frmBase

    Private ReadOnly txtMessage As New TextBox
    Private ReadOnly cmdOK As New Button

    Public Sub New()
        txtMessage.Multiline = True
        txtMessage.ReadOnly = True
        txtMessage.ScrollBars = ScrollBars.Vertical
        txtMessage.Dock = DockStyle.Fill
        cmdOK.Dock = DockStyle.Bottom
        ' Clicking the button ends the modal dialog with OK, and AcceptButton makes Enter do the
        ' same.
        cmdOK.DialogResult = DialogResult.OK
        Controls.Add(txtMessage)
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(420, 300)
    End Sub

    Protected Overrides Sub TranslateForm()
        cmdOK.Text = TL("OK")
    End Sub

    Public Sub DisplayMessage(ByVal sTitle As String, ByVal sText As String)
        Text = sTitle
        txtMessage.Text = sText
        ' Under automated testing the dialog is never shown, so the call returns at once. The
        ' title and text are still set.
        If Not ObroVia.modMain.gbAutoTesting Then ShowDialog()
    End Sub

End Class
