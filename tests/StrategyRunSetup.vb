Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009
Imports OTProcess2009
Imports OTVBA2009

''' <summary>
''' What the tests of the strategy run share: the program started, one symbol's bars in a data
''' folder of its own, a profile opened, one system script and a Systems -> Vote -> Orders strategy.
''' </summary>
Friend Module StrategyRunSetup

    ''' <summary>
    ''' The program started with symbol sSymbol in its symbol list, asBars its data file in sDir
    ''' ("date,open,high,low,close,volume,open interest" a line), and profile sProfile opened.
    ''' </summary>
    Friend Function StartWithSymbol(ByVal sDir As String, ByVal sSymbol As String, ByVal asBars() As String, ByVal sProfile As String) As OTCore2009.mdiMain
        Dim tSymbol As New tSymbol
        ObroVia.modMain.gbAutoTesting = True
        StartWithSymbol = OT2009.modStart.Startup()
        goGlobals.SymbolDir = sDir
        Directory.CreateDirectory(sDir)
        Call New CSymbol().GetConfirmSymbol(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, True)
        File.WriteAllLines(Path.Combine(sDir, sSymbol & ".csv"), asBars)
        StartWithSymbol.OpenProfile(sProfile)
    End Function

    ''' <summary>
    ''' sScript saved as the program's only system script, sName.
    ''' </summary>
    Friend Sub SaveSystem(ByVal sName As String, ByVal sScript As String)
        For Each sFile As String In CIDE.GetScriptFiles(enumVBAScriptType.enuSystem)
            File.Delete(sFile)
        Next
        CIDE.SaveScript(enumVBAScriptType.enuSystem, "", sName, sScript, True)
    End Sub

    ''' <summary>
    ''' Saves strategy sName: Systems (fMinTrades trades of its own, half of them won) -> Vote (one
    ''' vote) -> Orders (stop loss and profit target in percent, 0 for none).
    ''' </summary>
    Friend Sub SaveStrategy(ByVal sName As String, ByVal fMinTrades As Single, ByVal fStopLossPct As Single, ByVal fProfitTargetPct As Single)
        Dim oSystems As New CBlockSystemTesting, oVote As New CBlockClassicOTVoting, oOrders As New CBlockStops
        oSystems.SetParameters(New SortedList From {{"MinTrades", fMinTrades}, {"MinWinPct", 50}})
        oVote.SetParameters(New SortedList From {{"MinVotes", 1}})
        oOrders.SetParameters(New SortedList From {{"StopLossPct", fStopLossPct}, {"ProfitTargetPct", fProfitTargetPct}})
        Dim oTree As New CVotingTree(oOrders, "Orders", 1)
        oTree.maoTree(0) = New CVotingTree(oVote, "Vote", 1)
        oTree.maoTree(0).maoTree(0) = New CVotingTree(oSystems, "Systems", 0)
        If File.Exists(CStrategyManager.StrategiesPath() & sName & ".ots") Then File.Delete(CStrategyManager.StrategiesPath() & sName & ".ots")
        goVote.SaveTree(sName, oTree)
    End Sub

    ''' <summary>
    ''' Closes the program started by StartWithSymbol and deletes the data folder.
    ''' </summary>
    Friend Sub Finish(ByVal oMain As OTCore2009.mdiMain, ByVal sDir As String)
        oMain.Dispose()
        OT2009.modStart.Shutdown()
        goProfile = Nothing
        goGlobals.SymbolDir = Nothing
        Directory.Delete(sDir, True)
    End Sub

End Module
