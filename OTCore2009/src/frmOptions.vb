Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' Tools > Options: the program's settings that its parts read from the program's INI: the internet
''' time-out, the daily bars kept, the fewest realtime bars saved and the prior version's folder.
''' </summary>
Public Class frmOptions
    Inherits ObroVia.frmBase

    ''' <summary>
    ''' With Minimum left at its default of 0, the time-out accepts 0 to 600 and the two bar counts
    ''' 0 to 100000; a stored value outside these ranges makes the Value assignments in New throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents nudTimeOut As New NumericUpDown With {.Name = "nudTimeOut", .Maximum = 600, .Location = New Point(200, 12)}
    Friend WithEvents nudBarsDaily As New NumericUpDown With {.Name = "nudBarsDaily", .Maximum = 100000, .Location = New Point(200, 40)}
    Friend WithEvents nudMaxBarsSaved As New NumericUpDown With {.Name = "nudMaxBarsSaved", .Maximum = 100000, .Location = New Point(200, 68)}
    Friend WithEvents txtPriorVersion As New TextBox With {.Name = "txtPriorVersion", .Width = 200, .Location = New Point(200, 96)}
    ''' <summary>
    ''' cmdOK has no DialogResult of its own: the form closes only when cmdOK_Click sets
    ''' DialogResult at its end, after everything is saved.
    ''' </summary>
    Friend WithEvents cmdOK As New Button With {.Name = "cmdOK", .Location = New Point(244, 132)}
    Friend WithEvents cmdCancel As New Button With {.Location = New Point(324, 132), .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Label n is placed at y = 14 + 28n, giving 14, 42, 70 and 98, two pixels below the control of
    ''' the same row at 12, 40, 68 and 96, so the order here must match the controls' order.
    ''' </summary>
    Private ReadOnly masLabels() As String = {"Internet time-out (seconds)", "Daily bars kept", "Realtime bars saved", "Prior version's folder"}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(416, 168)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        For n As Integer = 0 To masLabels.Length - 1
            Controls.Add(New Label With {.Text = TL(masLabels(n)), .AutoSize = True, .Location = New Point(12, 14 + 28 * n)})
        Next
        Controls.AddRange(New Control() {nudTimeOut, nudBarsDaily, nudMaxBarsSaved, txtPriorVersion, cmdOK, cmdCancel})
        nudTimeOut.Value = goGlobals.InternetTimeOut
        nudBarsDaily.Value = goGlobals.LimitBarsDaily
        ' The default of 0 is used when the key is absent; this value, like the prior-version
        ' path, is read straight from the INI rather than from a global.
        nudMaxBarsSaved.Value = goGlobals.goIni.LoadData("RealTime", "MaxBarsSaved", 0)
        txtPriorVersion.Text = goGlobals.goIni.LoadData("Settings", "PriorVersionPath", "")
    End Sub

    ''' <summary>
    ''' Applies the settings and keeps them in the program's INI ([Options], [RealTime], [Settings]).
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        goGlobals.InternetTimeOut = CInt(nudTimeOut.Value)
        goGlobals.LimitBarsDaily = CInt(nudBarsDaily.Value)
        goGlobals.goIni.SaveData("Options", "InternetTimeOut", goGlobals.InternetTimeOut)
        goGlobals.goIni.SaveData("Options", "LimitBarsDaily", goGlobals.LimitBarsDaily)
        goGlobals.goIni.SaveData("RealTime", "MaxBarsSaved", CInt(nudMaxBarsSaved.Value))
        ' A blank or all-space path is not written, so the INI keeps its earlier PriorVersionPath
        ' and this field cannot clear it.
        If txtPriorVersion.Text.Trim().Length > 0 Then goGlobals.goIni.SaveData("Settings", "PriorVersionPath", txtPriorVersion.Text.Trim())
        DialogResult = DialogResult.OK
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Options")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

End Class
