Option Strict Off
Option Explicit On

''' <summary>
''' The small window that tells the user of new messages in the message center: how many of each
''' kind, and a link that opens the center's page. It stands above the given bottom-right corner
''' (of the main window).
''' </summary>
Public Class frmMessageNotify
    Inherits System.Windows.Forms.Form

    Private WithEvents lnkMessages As New LinkLabel
    Private ReadOnly lblCounts As New Label
    Private msMessageURL As String

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.Manual
        Text = ObroVia.TL("New Messages")
        ClientSize = New Size(240, 110)
        lblCounts.SetBounds(8, 8, 224, 72)
        lnkMessages.SetBounds(8, 84, 224, 20)
        lnkMessages.Text = ObroVia.TL("Open the Message Center")
        Controls.AddRange(New Control() {lblCounts, lnkMessages})
    End Sub

    ''' <summary>
    ''' Shows the counts of new messages; nBottom and nRight are the corner the window stands in.
    ''' </summary>
    Public Sub ShowNotification(ByVal nBottom As Integer, ByVal nRight As Integer, ByVal nSubscriptions As Integer, ByVal nAdministrative As Integer, _
        ByVal nEducation As Integer, ByVal nOffers As Integer, ByVal sMessageURL As String)

        msMessageURL = sMessageURL
        lblCounts.Text = ObroVia.TL("Subscriptions: %1", nSubscriptions) & vbCrLf & ObroVia.TL("Administrative: %1", nAdministrative) & vbCrLf & _
            ObroVia.TL("Education: %1", nEducation) & vbCrLf & ObroVia.TL("Offers: %1", nOffers)
        Location = New Point(nRight - Width, nBottom - Height)
        Show()
    End Sub

    Private Sub lnkMessages_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkMessages.LinkClicked
        Process.Start(msMessageURL)
        Close()
    End Sub

End Class
