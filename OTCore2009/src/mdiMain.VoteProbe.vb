Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' Strategy > Vote Probe: the strategies (goVote's), listed as the Strategy menu opens. The one
''' picked is run over the open profile's first symbol in daily bars, and the vote probe shows each
''' block's vote on the last bar.
''' </summary>
Partial Public Class mdiMain

    Public WithEvents mnuStrategyVoteProbe As New MenuItem("&Vote Probe")

    Private Sub mnuStrategy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuStrategy.Click
        Dim asNames() As String = Nothing
        mnuStrategyVoteProbe.MenuItems.Clear()
        OTVotingEngine2009.modMain.goVote.GetStrategyNames(asNames)
        For Each sName As String In asNames
            mnuStrategyVoteProbe.MenuItems.Add(sName, AddressOf mnuStrategyVoteProbeItem_Click)
        Next
        mnuStrategyVoteProbe.Enabled = goProfile IsNot Nothing AndAlso asNames.Length > 0
    End Sub

    Private Sub mnuStrategyVoteProbeItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim oVote As OTVotingEngine2009.CStrategyManager = OTVotingEngine2009.modMain.goVote
        Dim sName As String = CType(sender, MenuItem).Text
        Dim asSymbols() As String = ProfileSymbols()
        Dim oDP As CNSDPBase = Nothing

        If asSymbols.Length = 0 OrElse oVote.RunStrategy(sName, asSymbols(0), enuPeriodicity.enuPeriodDaily, 1, oDP) Is Nothing OrElse oDP.NumRec = 0 Then
            sbMain.Text = TL("The vote probe has no symbol's data to run %1 on.", sName)
            Exit Sub
        End If
        oVote.ShowVoteProbe(sName, oDP, oVote.VotingSignals, Nothing, New OTVotingEngine2009.CVotingResult, oDP.NumRec - 1)
    End Sub

End Class
