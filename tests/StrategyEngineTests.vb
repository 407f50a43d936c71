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

    ''' <summary>
    ''' Strategies is deleted and a new CStrategyManager is set, so no strategy or manager state
    ''' carries from one test into the next.
    ''' </summary>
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
        ' Built from the root down: Orders holds Vote in its only slot, and Vote holds Systems in
        ' its own.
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
        ' Returns the count, and the names come back sorted even though Beta was saved before
        ' Alpha.
        Assert.Equal(2, oMgr.GetStrategyNames(asNames))
        Assert.Equal(New String() {"Alpha", "Beta"}, asNames)

        Dim sPath As String = Nothing, sName As String = Nothing
        ' A copy of "Alpha" in "All Strategies" is offered the name "Alpha 2".
        Assert.True(CStrategyManager.GetNewPath("Alpha", "All Strategies", sPath, sName))
        Assert.Equal("Alpha 2", sName)

        Dim colList As New SortedList
        oMgr.GetParameterList(colList)
        ' The list nests strategy, then block UniqueID, then setting. StopLossPct starts at 5.
        Assert.Equal(5.0F, CSng(colList("Alpha")("Orders")("StopLossPct")))
        colList("Alpha")("Orders")("StopLossPct") = 7.5F
        oMgr.SetParameters(colList)

        colList = New SortedList
        oMgr.GetParameterList(colList)
        Assert.Equal(7.5F, CSng(colList("Alpha")("Orders")("StopLossPct")))
        ' SetParameters changed only Alpha's value; Beta keeps its 5.
        Assert.Equal(5.0F, CSng(colList("Beta")("Orders")("StopLossPct")))
        Assert.Equal("Systems", oMgr.GetTree("Alpha").maoTree(0).maoTree(0).moBlock.UniqueID)
    End Sub

    ''' <summary>
    ''' Returns the first open form of type T, or Nothing when none is open.
    ''' </summary>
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
        ' Sorted so the asserts do not depend on the order of the panel's controls.
        asNames.Sort()
        Return asNames
    End Function

    <Fact>
    Public Sub FlowchartEditorPicksSettingsAndRefusesEditsWithoutLicence()
        SaveStrategy("Alpha")
        Directory.CreateDirectory(AppPath() & "\Profiles")
        Dim sPath As String = AppPath() & "\Strategies\Alpha.ots"
        Dim asPicked() As String = Nothing
        ' The delegate only records the parameter path it is handed, for the assert after the
        ' pick.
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
            ' OnDoubleClick is protected on Control, so reflection raises it as a real
            ' double-click would.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oBlock, New Object() {EventArgs.Empty})
            Dim frmSettings As frmBlockSettings = OpenForm(Of frmBlockSettings)()
            frmSettings.PickSetting("StopLossPct")
            frmSettings.Close()
            ' The path's first element is empty; the block's UniqueID and the setting follow.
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
            ' Both the add and the delete were refused, so the same three blocks remain.
            Assert.Equal(New String() {"Orders", "Systems", "Vote"}, FlowChartBlocks(frm).ToArray())
        Finally
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub VoteProbeShowsEachBlocksVoteOnTheBar()
        SaveStrategy("Alpha")
        Directory.CreateDirectory(AppPath() & "\Profiles")
        Dim oTradePeriod As INSTradePeriodPC = goTradePeriodMgr.GetReference("IBM", "US", "", enuPeriodicity.Daily, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
        Dim oDP As New CDP
        oDP.Initialize("IBM", "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.Daily, 1, oTradePeriod, Nothing, Nothing, Nothing)
        Dim dDay As Date = #3/2/2009 9:30:00 AM#
        For nBar As Integer = 0 To 5
            ' Bar n's four prices are 10, 11, 9 and 10.5 plus n. Days step by one including
            ' weekends, so bar 2 is 3/4/2009.
            oDP.AddBar(dDay, oTradePeriod.ConvertDateToTBO(dDay), 10 + nBar, 11 + nBar, 9 + nBar, 10.5F + nBar, 1000, 0, False)
            dDay = dDay.AddDays(1)
        Next

        ' The strategy's signals: the Systems block's system bought on bar 2, the vote sold on bar 2.
        Dim oSignals As New CVotingSignals("Alpha")
        Dim oSystems As New CVotingSignals("Systems"), oVote As New CVotingSignals("Vote")
        oSystems.AddSystem(enuPeriodicity.Daily, 1, "MACD", True, False, 0, 1, New Integer() {enuSignals.enuSignalsLong}, New Integer() {2})
        oVote.SetVoteLine(enuPeriodicity.Daily, 1, 2, New Integer() {enuSignals.enuSignalsLong, enuSignals.enuSignalsShort}, New Integer() {1, 2}, New Short() {1, 0}, New Short() {0, 1})
        oSignals.AddChild(oSystems)
        oSignals.AddChild(oVote)
        oSignals.AddChild(New CVotingSignals("Orders"))

        ' The probe needs a current profile; the Finally sets it back to Nothing.
        BradaTia.goProfile = New CProfile
        BradaTia.goProfile.Name = "Test"
        ' The last argument 2 is the bar probed, which the label shows as oDP.Date(2).
        Dim frm As frmStrategyMain = OTVotingEngine2009.modMain.goVote.ShowVoteProbe("Alpha", oDP, oSignals, Nothing, New CVotingResult, 2)
        Try
            Assert.Equal(enuSignals.BuySignal, CType(frm.pnlFlowChart.Controls("Systems"), ctlBlock).FirstSignal)
            Assert.Equal(enuSignals.SellSignal, CType(frm.pnlFlowChart.Controls("Vote"), ctlBlock).FirstSignal)
            Assert.Equal(enuSignals.NeutalSignal, CType(frm.pnlFlowChart.Controls("Orders"), ctlBlock).FirstSignal)
            Assert.Equal("Advisor voting for " & Format(oDP.Date(2), "Long Date"), frm.lblAdvisorVoting.Text)
        Finally
            frm.Close()
            BradaTia.goProfile = Nothing
        End Try
    End Sub

    Friend Shared Function Order(ByVal nAction As IOrder.enuOrderAction, ByVal nType As IOrder.enuOrderType, ByVal nNextStep As Integer) As CTradeCondition
        ' A Satisfy condition for the whole quantity at the initial order level, going to step
        ' nNextStep. It is Friend so other test classes can build orders with it.
        Return New CTradeCondition With {.ConditionType = ITradeCondition.enuConditionType.Satisfy, .OrderAction = nAction, .OrderType = nType, .QuantityPercent = 100, .NextStep = nNextStep, .UseInitialOrderLevel = True}
    End Function

    <Fact>
    Public Sub TradePlanTemplateCompilesToAScript()
        Dim oRule As CTradeCondition = Order(IOrder.enuOrderAction.Buy, IOrder.enuOrderType.AtMarket, 0)
        ' Turned into a VBA virtual condition, so its rule text is what CompileTemplate compiles.
        oRule.ConditionType = ITradeCondition.enuConditionType.Virtual
        oRule.VirtualType = ITradeCondition.enuVirtualType.VBA
        oRule.VBARule = "SymbolData.NumRec > 5"
        Dim oStep As New CTradeStep
        oStep.AddCondition(oRule)
        Dim oPlan As New CTradePlan
        oPlan.AddStep(oStep)
        Dim oTemplate As New CTradePlanTemplate With {.TemplateName = "Rule", .LongPlan = oPlan}
        Assert.True(oTemplate.CopyLongPlan(Nothing, Nothing))

        Dim sError As String = Nothing
        ' sError is passed as the assert's message, so a failed compile reports its error.
        Assert.True(New CTradePlanUtils().CompileTemplate("Alpha", "TradePlans", oTemplate, sError), sError)

        ' The compiler and method names are built from "Alpha", "TradePlans" and LongPlan, as
        ' passed to CompileTemplate.
        Dim oCompiler As OTVBA2009.CVBCompiler = OTVBA2009.CIDE.GetInstance().GetCompiler("_Alpha_TradePlans_LongPlan")
        Assert.True(oCompiler.Compiled)
        Assert.True(oCompiler.MethodExistsInAssembly("_mod_Alpha_TradePlans_LongPlan_0_0", "_Alpha_TradePlans_LongPlan_0_0", Nothing))
        ' CopyLongPlan filled the short plan from the long one: the Buy becomes Sell_Short.
        Assert.Equal(IOrder.enuOrderAction.Sell_Short, oTemplate.ShortPlan(0)(0).OrderAction)
    End Sub

End Class
