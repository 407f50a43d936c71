Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Help > Registration: the program's registration state, and a box for a registration code. The
''' program holds no key validator, so every code is refused and the state stays as it is.
''' </summary>
Public Class frmRegistration
    Inherits Form

    Private ReadOnly moSecurity As CSecurity
    Friend WithEvents lblState As New Label With {.AutoSize = True, .Location = New Point(16, 16)}
    Friend WithEvents lblCustomer As New Label With {.AutoSize = True, .Location = New Point(16, 40)}
    Friend WithEvents txtCode As New TextBox With {.Name = "txtCode", .Location = New Point(16, 72), .Width = 280}
    Friend WithEvents lblMessage As New Label With {.Name = "lblMessage", .AutoSize = True, .Location = New Point(16, 104)}
    Friend WithEvents cmdRegister As New Button With {.Name = "cmdRegister", .Location = New Point(136, 136), .Width = 80}
    Friend WithEvents cmdClose As New Button With {.Location = New Point(224, 136), .Width = 80, .DialogResult = DialogResult.Cancel}

    Public Sub New(ByVal oSecurity As CSecurity, ByVal sEdition As String)
        moSecurity = oSecurity
        Text = TL("Registration")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(320, 176)
        CancelButton = cmdClose
        lblState.Text = TL("%1: %2", AppName(), sEdition)
        lblCustomer.Text = TL("Customer number: %1  User: %2", oSecurity.CustomerNumber, oSecurity.UserName)
        cmdRegister.Text = TL("&Register")
        cmdClose.Text = TL("&Close")
        Controls.AddRange(New Control() {lblState, lblCustomer, txtCode, lblMessage, cmdRegister, cmdClose})
    End Sub

    ''' <summary>
    ''' Refuses the code entered: no key is made and the licence keeps its state.
    ''' </summary>
    Private Sub cmdRegister_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRegister.Click
        moSecurity.Initialize()
        lblMessage.Text = TL("The registration code '%1' is not valid.", txtCode.Text.Trim())
    End Sub

End Class
