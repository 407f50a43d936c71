Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' Help > About: the program's name, version and the edition it is given.
''' </summary>
Public Class frmAbout
    Inherits ObroVia.frmBase

    Friend WithEvents lblProduct As New Label With {.AutoSize = True, .Location = New Point(16, 16)}
    Friend WithEvents lblVersion As New Label With {.AutoSize = True, .Location = New Point(16, 40)}
    Friend WithEvents lblEdition As New Label With {.AutoSize = True, .Location = New Point(16, 64)}
    ''' <summary>
    ''' DialogResult.OK lets the button close the modal dialog without a Click handler;
    ''' AcceptButton, set in New, makes Enter do the same.
    ''' </summary>
    Friend WithEvents cmdOK As New Button With {.Location = New Point(224, 96), .DialogResult = DialogResult.OK}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(320, 136)
        Me.AcceptButton = cmdOK
        Me.Controls.AddRange(New Control() {lblProduct, lblVersion, lblEdition, cmdOK})
    End Sub

    ''' <summary>
    ''' Shows the box with sEdition until the user closes it.
    ''' </summary>
    Public Sub Display(ByVal sEdition As String)
        ' The texts are set on each call just before ShowDialog, so the labels show the values
        ' current at the time the box opens.
        lblProduct.Text = AppName()
        lblVersion.Text = TL("Version %1.%2 (build %3)", goGlobals.DISPLAY_VER, goGlobals.PRODUCT_VERSION_RELEASE, goGlobals.BUILD_NUMBER)
        lblEdition.Text = sEdition
        ' ShowDialog blocks until the box closes; the caller then disposes the form, as
        ' mnuHelpAbout_Click does.
        ShowDialog()
    End Sub

    ''' <summary>
    ''' The caption and button text come from TL here, while the label texts are filled in Display.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("About %1", AppName())
        cmdOK.Text = TL("OK")
    End Sub

End Class
