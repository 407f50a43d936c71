Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009

''' <summary>
''' The strategy run (CStrategyManager.RunStrategy, the run the reporting engine and the Strategy
''' Finder are handed): a strategy's blocks over a symbol's series from the data manager.
''' </summary>
Public Class StrategyRunTests

    ''' <summary>
    ''' The entry and exit bars of each closed trade, and their net profit (filled at the next open).
    ''' </summary>
    Private Shared Function Trades(ByVal oSignals As CSignalsExBase, ByVal oDP As CNSDPBase, ByRef fNet As Single) As List(Of Integer())
        Dim aanTrades As New List(Of Integer())
        Dim nEntry, nExit, nNext, nLastExit As Integer, fEntry As Single, bLong As Boolean
        fNet = 0
        Do While oSignals.GetNextTrade(0, nEntry, nExit, nNext, nLastExit, fEntry, bLong)
            aanTrades.Add(New Integer() {nEntry, nExit})
            fNet += oDP.Open(nExit + 1) - oDP.Open(nEntry + 1)
        Loop
        Return aanTrades
    End Function

    <Fact>
    Public Sub StrategyRunTradesTheSystemScriptsVotesWithItsOrders()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "StrategyRunTests_" & Guid.NewGuid().ToString("N"))
        ' The symbol's bars, as the data manager reads them: open, high, low, close. Opening a profile
        ' hands the reporting engine the strategy run and the symbol list's symbols.
        Dim oMain As OTCore2009.mdiMain = StartWithSymbol(sDir, "SRUN", {"2009-03-02 00:00:00,100,101,99,100,1000,0", "2009-03-03 00:00:00,100,100,97,98,1000,0",
                "2009-03-04 00:00:00,97,98,95,96,1000,0", "2009-03-05 00:00:00,96,99,96,99,1000,0", "2009-03-06 00:00:00,100,102,99,101,1000,0",
                "2009-03-09 00:00:00,101,101,94,95,1000,0", "2009-03-10 00:00:00,96,100,96,100,1000,0", "2009-03-11 00:00:00,99,104,99,103,1000,0",
                "2009-03-12 00:00:00,103,104,101,102,1000,0", "2009-03-13 00:00:00,102,103,101,102,1000,0"}, "StrategyRun")
        Try
            Dim oEngine As RalviVio.CReportingEngineLib = RalviVio.modMain.goReportingEngineLib
            Assert.Contains("SRUN", oEngine.Symbols)

            ' A system script: long after a lower close, out after a higher one.
            SaveSystem("DipBuyer", "Dim anSig(SymbolData.NumRec - 1) As Integer" & vbCrLf &
                "For n As Integer = 1 To SymbolData.NumRec - 1" & vbCrLf &
                "    If SymbolData.Close(n) < SymbolData.Close(n - 1) Then anSig(n) = enuSignals.Buy" & vbCrLf &
                "    If SymbolData.Close(n) > SymbolData.Close(n - 1) Then anSig(n) = enuSignals.enuSignalsExit" & vbCrLf &
                "Next" & vbCrLf & "Return anSig")

            ' Systems -> Vote -> Orders (stop loss 5%, profit target 10%).
            SaveStrategy("Dips", 2, 5, 10)

            ' Bought on bars 1, 5 and 8, sold on 3 and 6: 97 -> 100 and 96 -> 99; the last is still open.
            Dim oDP As CNSDPBase = Nothing, fNet As Single
            Dim oSignals As CSignalsExBase = oEngine.RunStrategy("Dips", "SRUN", enuPeriodicity.Daily, 1, oDP)
            Assert.Equal(10, oDP.NumRec)
            Assert.Equal({New Integer() {1, 3}, New Integer() {5, 6}}, Trades(oSignals, oDP, fNet))
            Assert.Equal(6.0F, fNet)

            ' A 1% stop loss closes the first trade on bar 2 (96, down 1.03% from 97): 97 -> 96.
            Dim colList As New SortedList
            goVote.GetParameterList(colList)
            colList("Dips")("Orders")("StopLossPct") = 1.0F
            goVote.SetParameters(colList)
            oSignals = oEngine.RunStrategy("Dips", "SRUN", enuPeriodicity.Daily, 1, oDP)
            Assert.Equal({New Integer() {1, 2}, New Integer() {5, 6}}, Trades(oSignals, oDP, fNet))
            Assert.Equal(2.0F, fNet)

            ' A system with fewer trades of its own than the Systems block asks for gives no votes.
            colList("Dips")("Systems")("MinTrades") = 3.0F
            goVote.SetParameters(colList)
            Assert.Empty(Trades(oEngine.RunStrategy("Dips", "SRUN", enuPeriodicity.Daily, 1, oDP), oDP, fNet))
            Assert.Null(oEngine.RunStrategy("Dips", "NOSUCH", enuPeriodicity.Daily, 1, oDP))
        Finally
            Finish(oMain, sDir)
        End Try
    End Sub

    <Fact>
    Public Sub StrategyRunTradesTheTradePlanOverTheDataManagersSeries()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "StrategyRunTests_" & Guid.NewGuid().ToString("N"))
        Dim oMain As OTCore2009.mdiMain = StartWithSymbol(sDir, "SRUN", {"2009-03-02 00:00:00,99,100,98,99,1000,0", "2009-03-03 00:00:00,99,101,98,100,1000,0",
                "2009-03-04 00:00:00,100,101,99,100,1000,0", "2009-03-05 00:00:00,101,103,100,102,1000,0", "2009-03-06 00:00:00,102,105,99,104,1000,0",
                "2009-03-09 00:00:00,105,112,104,110,1000,0", "2009-03-10 00:00:00,110,111,108,109,1000,0", "2009-03-11 00:00:00,110,111,109,110,1000,0",
                "2009-03-12 00:00:00,109,111,103,111,1000,0", "2009-03-13 00:00:00,111,112,110,112,1000,0"}, "StrategyRun")
        Try
            ' A system buying after a close no higher than the last: bars 2 and 6.
            SaveSystem("Flat", "Dim anSig(SymbolData.NumRec - 1) As Integer" & vbCrLf &
                "For n As Integer = 1 To SymbolData.NumRec - 1" & vbCrLf &
                "    If SymbolData.Close(n) <= SymbolData.Close(n - 1) Then anSig(n) = enuSignals.Buy" & vbCrLf &
                "Next" & vbCrLf & "Return anSig")

            ' Systems -> Trade Plans, the plan kept in the strategy file: buy at the close, then sell
            ' at a limit 10% above the entry or at a stop 5% below it.
            Dim oEntry As New CTradeStep, oExit As New CTradeStep, oPlan As New CTradePlan
            oEntry.AddCondition(StrategyEngineTests.Order(IOrder.enuOrderAction.Buy, IOrder.enuOrderType.MarketOnClose, 1))
            Dim oTarget As CTradeCondition = StrategyEngineTests.Order(IOrder.enuOrderAction.Sell, IOrder.enuOrderType.Limit, 0)
            oTarget.LimitOffset = 10 : oTarget.LimitOffsetUnit = IOrder.enuOffsetUnit.enuOffsetUnitPercent : oTarget.LimitOffsetDirection = IOrder.enuOffsetDirection.enuAboveEntry
            Dim oStop As CTradeCondition = StrategyEngineTests.Order(IOrder.enuOrderAction.Sell, IOrder.enuOrderType.Complex_ATR, 0)
            oStop.StopOffset = 5 : oStop.StopOffsetUnit = IOrder.enuOffsetUnit.enuOffsetUnitPercent : oStop.StopOffsetDirection = IOrder.enuOffsetDirection.enuBelowEntry
            oExit.AddCondition(oTarget)
            oExit.AddCondition(oStop)
            oPlan.AddStep(oEntry)
            oPlan.AddStep(oExit)
            Dim oSystems As New CBlockSystemTesting
            oSystems.SetParameters(New SortedList From {{"MinTrades", 0}, {"MinWinPct", 0}})
            Dim oTree As New CVotingTree(New CBlockTradePlans, "TradePlans", 1)
            oTree.maoTree(0) = New CVotingTree(oSystems, "Systems", 0)
            goVote.SaveTree("Planned", oTree)
            Using oConn As New CADOConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CStrategyManager.StrategiesPath() & "Planned.ots")
                Dim oUtils As New CTradePlanUtils
                oUtils.CreateTradePlanTables("TradePlans", oConn)
                oUtils.SaveTemplateData(oConn, New CTradePlanTemplate With {.TemplateName = "Target and stop", .LongPlan = oPlan}, "TradePlans")
            End Using

            Dim oDP As CNSDPBase = Nothing, fNet As Single
            Dim oSignals As CSignalsExBase = RalviVio.modMain.goReportingEngineLib.RunStrategy("Planned", "SRUN", enuPeriodicity.Daily, 1, oDP)
            ' Bought at the signal bars' closes (100, 109) on bars 3 and 7; the first sold at its
            ' limit 110 (100 + 10%) on bar 5 (high 112), the second at its stop 103.55 (109 - 5%) on
            ' bar 8 (low 103): the run's trades go from the signal bars to the exits' bars.
            Assert.Equal({New Integer() {2, 5}, New Integer() {6, 8}}, Trades(oSignals, oDP, fNet))
            Dim anSig(9) As Integer, aoOrders() As COrderStrategy = Nothing
            anSig(2) = enuSignals.enuSignalsLong
            anSig(6) = enuSignals.enuSignalsLong
            Assert.Equal(2, goVote.ApplyTradePlan("Planned", oDP, anSig, New TypeTradeCommissions, aoOrders))
            Assert.Equal({3, 5, 7, 8}, {aoOrders(0).nEntryRec, aoOrders(0).nExitRec, aoOrders(1).nEntryRec, aoOrders(1).nExitRec})
            Assert.Equal({100.0F, 110.0F, 109.0F, 103.55F}, {aoOrders(0).fEntryValue, aoOrders(0).fExitValue, aoOrders(1).fEntryValue, aoOrders(1).fExitValue})
        Finally
            Finish(oMain, sDir)
        End Try
    End Sub

    <Fact>
    Public Sub VoteConfirmFilterAndOrdersRules()
        Dim oTradePeriod As INSTradePeriodPC = goTradePeriodMgr.GetReference("SRUN", "US", "", enuPeriodicity.Daily, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
        Dim oDP As New CDP
        oDP.Initialize("SRUN", "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.Daily, 1, oTradePeriod, Nothing, Nothing, Nothing)
        Dim afClose() As Single = {10, 11, 12, 11, 10, 9, 10, 11}
        For nBar As Integer = 0 To afClose.Length - 1
            oDP.AddBar(#3/2/2009#.AddDays(nBar), nBar, afClose(nBar), afClose(nBar), afClose(nBar), afClose(nBar), 1000, 0, False)
        Next

        ' A buys on bar 1 and sells short on 4; B buys on 2 and gets out on 5: long from 1, out on the
        ' tie at 4, short from 5.
        Dim oVote As New CBlockClassicOTVoting
        oVote.SetParameters(New SortedList From {{"MinVotes", 1}})
        Dim aanVote As List(Of Integer()) = oVote.Run("S", oDP, New List(Of Integer()) From {New Integer() {0, 1, 0, 0, 2, 0, 0, 0}, New Integer() {0, 0, 1, 0, 0, 4, 0, 0}})
        Assert.Equal(New Integer() {0, 1, 0, 0, 4, 2, 0, 0}, aanVote(0))

        ' Confirmed a bar later unless another signal came: the exit on 4 is not.
        Dim aanConfirmed As List(Of Integer()) = New CBlockClassicConfirmation().Run("S", oDP, aanVote)
        Assert.Equal(New Integer() {0, 0, 1, 0, 0, 0, 2, 0}, aanConfirmed(0))

        ' Over a 2-bar average: the long on bar 2 (12 > 11.5) passes, the short on 6 (10 > 9.5) doesn't.
        Dim oFilter As New CBlockFilter
        oFilter.SetParameters(New SortedList From {{"Periods", 2}})
        Assert.Equal(New Integer() {0, 0, 1, 0, 0, 0, 0, 0}, oFilter.Run("S", oDP, aanConfirmed)(0))

        ' The Orders block reverses on the opposite entry (out and short on bar 3, filled at 10), and
        ' its 10% profit target takes the short out on bar 5 (9).
        Assert.Equal(New Integer() {0, 1, 0, 6, 0, 4, 0, 0}, New CBlockStops().Run("S", oDP, New List(Of Integer()) From {New Integer() {0, 1, 0, 2, 0, 0, 0, 0}})(0))
    End Sub

End Class
