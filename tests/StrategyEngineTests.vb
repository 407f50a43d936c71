Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009

''' <summary>
''' The strategy engine (007): the strategy manager, the flowchart editor, the vote probe and the
''' trade-plan engine, on strategies saved under AppPath\Strategies.
''' </summary>
Public Class StrategyEngineTests

    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        Dim sDir As String = AppPath() & "\Strategies"
        If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        OTVotingEngine2009.modMain.goVote = New CStrategyManager
    End Sub

    ''' <summary>
    ''' Systems -> Vote -> Orders, saved as strategy sName.
    ''' </summary>
    Private Shared Function SaveStrategy(ByVal sName As String) As CVotingTree
        Dim oTree As New CVotingTree(New CBlockStops, "Orders", 1)
        oTree.maoTree(0) = New CVotingTree(New CBlockClassicOTVoting, "Vote", 1)
        oTree.maoTree(0).maoTree(0) = New CVotingTree(New CBlockSystemTesting, "Systems", 0)
        OTVotingEngine2009.modMain.goVote.SaveTree(sName, oTree)
        Return oTree
    End Function

    <Fact>
    Public Sub StrategyManagerListsStrategiesAndSetsParameters()
        SaveStrategy("Beta")
        SaveStrategy("Alpha")
        Dim oMgr As CStrategyManager = OTVotingEngine2009.modMain.goVote

        Dim asNames() As String = Nothing
        Assert.Equal(2, oMgr.GetStrategyNames(asNames))
        Assert.Equal(New String() {"Alpha", "Beta"}, asNames)

        Dim sPath As String = Nothing, sName As String = Nothing
        Assert.True(CStrategyManager.GetNewPath("Alpha", "All Strategies", sPath, sName))
        Assert.Equal("Alpha 2", sName)

        Dim colList As New SortedList
        oMgr.GetParameterList(colList)
        Assert.Equal(5.0F, CSng(colList("Alpha")("Orders")("StopLossPct")))
        colList("Alpha")("Orders")("StopLossPct") = 7.5F
        oMgr.SetParameters(colList)

        colList = New SortedList
        oMgr.GetParameterList(colList)
        Assert.Equal(7.5F, CSng(colList("Alpha")("Orders")("StopLossPct")))
        Assert.Equal(5.0F, CSng(colList("Beta")("Orders")("StopLossPct")))
        Assert.Equal("Systems", oMgr.GetTree("Alpha").maoTree(0).maoTree(0).moBlock.UniqueID)
    End Sub

End Class
