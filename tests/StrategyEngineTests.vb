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

    Private Shared Function OpenForm(Of T As Form)() As T
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is T Then Return CType(frm, T)
        Next
        Return Nothing
    End Function

    Private Shared Function FlowChartBlocks(ByVal frm As frmStrategyMain) As List(Of String)
        Dim asNames As New List(Of String)
        For Each oControl As Control In frm.pnlFlowChart.Controls
            If TypeOf oControl Is ctlBlock Then asNames.Add(oControl.Name)
        Next
        asNames.Sort()
        Return asNames
    End Function

    <Fact>
    Public Sub FlowchartEditorPicksSettingsAndRefusesEditsWithoutLicence()
        SaveStrategy("Alpha")
        Directory.CreateDirectory(AppPath() & "\Profiles")
        Dim sPath As String = AppPath() & "\Strategies\Alpha.ots"
        Dim asPicked() As String = Nothing
        Dim delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter =
            Sub(asParam, nType, bDisplay, fMin, fMax, fIncrement) asPicked = asParam

        ' The Strategy Finder's Add parameter: the editor shows the saved tree.
        Assert.True(OTVotingEngine2009.modMain.goVote.EditSettingsEx("Test", sPath, delAddParam))
        Dim frm As frmStrategyMain = OpenForm(Of frmStrategyMain)()
        Try
            Assert.Equal(New String() {"Orders", "Systems", "Vote"}, FlowChartBlocks(frm).ToArray())
            Dim oTree As CVotingTree = Nothing, sNewPath As String = Nothing
            frm.GetValues(oTree, sNewPath)
            Assert.Equal("Vote", oTree.maoTree(0).moBlock.UniqueID)
            Assert.Equal(sPath, sNewPath)

            ' Double-clicking a block shows its settings; picking one hands it to the finder.
            Dim oBlock As Control = frm.pnlFlowChart.Controls("Orders")
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oBlock, New Object() {EventArgs.Empty})
            Dim frmSettings As frmBlockSettings = OpenForm(Of frmBlockSettings)()
            frmSettings.PickSetting("StopLossPct")
            frmSettings.Close()
            Assert.Equal(New String() {"", "Orders", "StopLossPct"}, asPicked)
        Finally
            frm.Close()
        End Try

        ' Editing the flowchart needs AuthorizedEditFlowchart: unregistered, adding and deleting are refused.
        OTVotingEngine2009.modMain.goVote.EditSettingsEx("Test", sPath, Nothing)
        frm = OpenForm(Of frmStrategyMain)()
        Try
            frm.TestAddingBlock("OTVotingEngine2009.CBlockFilter")
            frm.TestDeletingBlock("Vote")
            Assert.Equal(New String() {"Orders", "Systems", "Vote"}, FlowChartBlocks(frm).ToArray())
        Finally
            frm.Close()
        End Try
    End Sub

End Class
