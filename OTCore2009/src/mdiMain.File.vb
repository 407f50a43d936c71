Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' The File menu: a new profile (frmProfileNew), opening one (frmProfileOpen), Exit.
''' </summary>
Partial Public Class mdiMain

    Private Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNew.Click
        Dim sName As String = "", sDescription As String = ""
        Dim nMode As enuProfileMode, nType As enuProfileType

        Using oForm As New frmProfileNew
            If Not oForm.ShowUI(sName, sDescription, nMode, nType) Then Exit Sub
        End Using
        Dim oProfile As New CProfile With {.Name = sName, .Description = sDescription, .ProfileMode = nMode, .ProfileType = nType}
        oProfile.Save()
        OpenProfile(sName)
    End Sub

    Private Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileOpen.Click
        Dim sName As String = ""

        Using oForm As New frmProfileOpen
            If Not oForm.ShowUI(sName) Then Exit Sub
        End Using
        OpenProfile(sName)
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Makes the profile sName (of Profiles\) the open one, goProfile, that the menus work on.
    ''' </summary>
    Public Sub OpenProfile(ByVal sName As String)
        If goProfile IsNot Nothing Then goProfile.Dispose()
        goProfile = New CProfile
        goProfile.Name = sName
        goGlobals.gcolProfiles(sName) = goProfile
        ' The strategies' time frames follow the profile's mode.
        OTVotingEngine2009.modMain.goVote = New OTVotingEngine2009.CStrategyManager
        ' The reports and the Strategy Finder take their trades from the strategy run, over the symbols.
        Call New RalviVio.CReportingEngineLib().Initialize(ProfileSymbols(), AddressOf OTVotingEngine2009.modMain.goVote.RunStrategy)
        Text = TL("%1 - %2", AppName(), sName)
        sbMain.Text = TL("Profile %1 open", sName)
        mnuStrategyFinder.Enabled = True
        mnuPatternEngine.Enabled = True
    End Sub

End Class
