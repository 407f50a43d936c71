Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009
Imports OTProcess2009

Public Class ProcessTests

    Private Shared Function TempDir() As String
        Return Path.Combine(Path.GetTempPath(), "ProcessTests_" & Guid.NewGuid().ToString("N"))
    End Function

    ''' <summary>
    ''' A daily series of the closes, each bar fRange above and below its close.
    ''' </summary>
    Private Shared Function DailyDP(ByVal sSymbol As String, ByVal adDate() As Date, ByVal afClose() As Single, Optional ByVal fRange As Single = 0) As CDP
        Dim oDP As New CDP
        oDP.Initialize(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.Daily, 1, goTradePeriodMgr.GetReference(sSymbol, "US", "NYSE", enuPeriodicity.Daily, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing), Nothing, Nothing, Nothing)
        For nBar As Integer = 0 To adDate.Length - 1
            oDP.AddBar(adDate(nBar), nBar, afClose(nBar), afClose(nBar) + fRange, afClose(nBar) - fRange, afClose(nBar), 1000, 0, False)
        Next
        Return oDP
    End Function

    <Fact>
    Public Sub SeasonalityAndCOTDataReadBackForASymbol()
        Dim sDir As String = TempDir()
        Dim oSeason As New CSeasonality
        Dim oCOT As New CCOTData
        Try
            ' Month ends: January +10% in 2008 and +10% in 2009, February -10% in 2008; the gap from
            ' February to December 2008 and the open February of 2009 give no figure.
            Dim oDP As CDP = DailyDP("ABC", New Date() {#12/31/2007#, #1/31/2008#, #2/29/2008#, #12/31/2008#, #1/30/2009#, #2/27/2009#}, _
                                     New Single() {100, 110, 99, 200, 220, 230})
            Assert.True(oSeason.Initialize(sDir & "\Database\season32.otd"))
            oSeason.Update(oDP)
            Dim oData As CSeasonalityData = oSeason.GetSeasonalityData("ABC", "NYSE")
            Assert.Equal(10.0F, oData.MonthlyChange(1), 3)
            Assert.Equal(2S, oData.NumYears(1))
            Assert.Equal(-10.0F, oData.MonthlyChange(2), 3)
            Assert.Equal(1S, oData.NumYears(2))
            Assert.Equal(0S, oData.NumYears(12))
            Assert.Null(oSeason.GetSeasonalityData("XYZ", "NYSE"))
            ' A symbol named without its exchange (the seasonality toolbar's) finds the figures of its own.
            Assert.Equal(10.0F, oSeason.GetSeasonalityData("ABC", "").MonthlyChange(1), 3)

            ' The COT reports come in as rows of cot32.otd.
            Assert.True(oCOT.Initialize(sDir & "\Database\cot32.otd"))
            Dim oDB As DAO.Database = New DAO.DBEngine().OpenDatabase(sDir & "\Database\cot32.otd")
            oDB.Execute("INSERT INTO COT VALUES ('C', 'CBOT', 'Corn', #3/10/2009#, 1, 2, 3, 4, 5, 6)")
            oDB.Execute("INSERT INTO COT VALUES ('C', 'CBOT', 'Corn', #3/3/2009#, 10, 20, 30, 40, 50, 60)")
            oDB.Close()
            oCOT.Update()
            Assert.Equal("20090310", oCOT.CurrentDBStamp)
            Dim oCmdty As CCOTCommodityData = oCOT.GetCommodityData("C", "CBOT")
            Assert.Equal("Corn", oCmdty.Description)
            Assert.Equal(New Date() {#3/3/2009#, #3/10/2009#}, oCmdty.ArrDate())
            Assert.Equal(New Single() {30, 3}, oCmdty.ArrLong(1))
            Assert.Equal(New Single() {60, 6}, oCmdty.ArrShort(2))
        Finally
            oSeason.Terminate()
            oCOT.Terminate()
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub SymbolSeriesComeFromTheDataFileThroughTheDataManager()
        Dim sDir As String = TempDir()
        Dim tSymbol As New tSymbol
        Try
            goGlobals.SymbolDir = sDir
            ' Two symbols of the symbol list, and their data files as the program reads them.
            Assert.NotNull(New CSymbol().GetConfirmSymbol("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, True))
            Assert.NotNull(New CSymbol().GetConfirmSymbol("PTB", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, True))
            Directory.CreateDirectory(sDir)
            File.WriteAllLines(Path.Combine(sDir, "PTA.csv"), {"2009-03-02 00:00:00,10,11,9,10.5,100,0", "2009-03-03 00:00:00,10.5,12,10,11.5,200,0", "2009-03-04 00:00:00,11.5,13,11,12.5,300,0"})
            File.WriteAllLines(Path.Combine(sDir, "PTB.csv"), {"2009-03-02 00:00:00,50,50,50,50,1,0", "2009-03-04 00:00:00,52,52,52,52,1,0"})

            Dim oMgr As New CDPMgr
            Dim oDP As CDP = oMgr.GetDPEx("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, enuPeriodicity.Daily, 1, False)
            Assert.Equal(3, oDP.NumRec)
            Assert.Equal(New Single() {10.5, 11.5, 12.5}, oDP.ArrClose().Take(3).ToArray())
            Assert.Equal(13.0F, oDP.High(2))
            Assert.Same(oDP, oMgr.GetDPEx("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, enuPeriodicity.Daily, 1, False))

            ' The same symbol loaded again is one entry of goSymbolMgr.
            Dim nCount As Integer = goSymbolMgr.Count
            Dim oAgain As New CSymbol
            oAgain.Initialize("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)
            Assert.Equal(nCount, goSymbolMgr.Count)

            ' A script's GetClose reaches the manager through the series: the other symbol's closes
            ' on the series' dates; an unknown symbol has no series and marks the script's failure.
            OTLanguage2009._modMain.SymbolData = oDP
            OTLanguage2009._modMain._SetVBAFailure(False)
            Assert.Equal(New Single() {50, 50, 52}, OTLanguage2009._modMain.GetClose("PTB"))
            Assert.False(OTLanguage2009._modMain._GetVBAFailure())
            Assert.Null(oMgr.GetDPEx("NOSUCH", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, enuPeriodicity.Daily, 1, False))
            OTLanguage2009._modMain.GetClose("NOSUCH")
            Assert.True(OTLanguage2009._modMain._GetVBAFailure())

            ' The symbol's real-time data loads its daily series through the program's process
            ' callback, which asks the data manager.
            Dim oRTData As IOTRTData = Nothing
            goOTProcessCallback = New CProcessCallback(New CSecurity) With {.DPMgr = oMgr}
            goDataServer = goOTProcessCallback
            ' A symbol already updated to its last bar, with that bar's prices, keeps that date when the series loads.
            Dim oSymbol As CSymbol = New CSymbol().GetConfirmSymbol("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, False)
            oSymbol.SetField("Updated", oDP.Date(2)) : oSymbol.SetField("Open", 11.5F) : oSymbol.SetField("High", 13.0F)
            oSymbol.SetField("Low", 11.0F) : oSymbol.SetField("Close", 12.5F) : oSymbol.SetField("Volume", 300.0F)
            Assert.Equal(3, oMgr.GetDataReference("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, enuPeriodicity.Daily, 1, False, oRTData).NumRec)
            oMgr.FreeDataReference(oRTData)
            Assert.Equal(oDP.Date(2), goDataSymbolObject.GetFieldDate("Updated"))
            ' Its weekly series is the daily bars in one week, with the symbol's profit data.
            Dim oWeekly As CDP = oMgr.GetDataReference("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, enuPeriodicity.Weekly, 1, False, oRTData)
            Assert.Equal(1, oWeekly.NumRec)
            Assert.Equal(New Single() {10, 13, 9, 12.5}, New Single() {oWeekly.Open(0), oWeekly.High(0), oWeekly.Low(0), oWeekly.Close(0)})
            Assert.Equal(1.0, oWeekly.ProfitData.PriceFactor)
            oMgr.FreeDataReference(oRTData)
        Finally
            goOTProcessCallback = Nothing
            goDataServer = Nothing
            goGlobals.SymbolDir = Nothing
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ATickFromTheDataSourceLandsInTheCurrentBar()
        Dim oFeed As New CRTData
        Dim oRTData As New CRTData
        oFeed.Initialize("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)
        oRTData.Initialize("PTA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)
        oRTData.PCRecord(enuPeriodicity.Intraday, 5, 0)
        oRTData.CreateEmptyDPs()
        Dim oDP As CDP = oRTData.GetDP(enuPeriodicity.Intraday, 5)
        Assert.Equal(0, oDP.NumRec)

        oFeed.AddNotify(oRTData)
        oFeed.AddTick(#3/2/2009 10:01:00 AM#, 100, 10, False)
        oFeed.AddTick(#3/2/2009 10:03:00 AM#, 102, 20, True)

        ' Both trades fall in the 10:00 bar of five minutes.
        Assert.Equal(1, oDP.NumRec)
        Assert.Equal(#3/2/2009 10:00:00 AM#, oDP.Date(0))
        Assert.Equal(New Single() {100, 102, 100, 102, 30}, New Single() {oDP.Open(0), oDP.High(0), oDP.Low(0), oDP.Close(0), oDP.Volume(0)})
    End Sub

    <Fact>
    Public Sub PatternManagerFindsAndRatesAGapBuiltByHand()
        Dim oTool As New OTPatternEngine2009.CPatternTool
        Try
            oTool.LoadPatternManager(Nothing, Nothing)
            Assert.True(oTool.IsManagerLoaded)

            ' Overlapping bars but one: the fourth bar's low (11.2) is above the third bar's high (11).
            Dim oDP As CDP = DailyDP("GAP", New Date() {#3/2/2009#, #3/3/2009#, #3/4/2009#, #3/5/2009#, #3/6/2009#}, New Single() {10, 10.2, 10.5, 12, 12.1}, 0.5)
            oTool.AnalyzePatternForSymbol(Nothing, oDP, Nothing, enuPeriodicity.Daily, 1)

            Dim atFound() As ObroVia.CPatternBase.TypePatternResult = OTPatternEngine2009.goPatternMgr.Results("GAP", enuPeriodicity.Daily, 1).Results
            Assert.Single(atFound)
            Assert.Equal("GAPUP", atFound(0).sPatternCode)
            Assert.Equal(New Integer() {2, 3}, New Integer() {atFound(0).nStartRec, atFound(0).nEndRec})
            Assert.Equal(enuSignalSign.enuLong, atFound(0).nDirection)
            ' No earlier gap in the series: weak, by the automatic thresholds of its settings.
            Assert.Equal(enuPatternPower.enuPatternWeak, atFound(0).nStrength)
            Assert.Contains("Buy", OTPatternEngine2009.goPatternMgr.Describe("GAP", enuPeriodicity.Daily, 1)(0))

            ' A two-bar pattern is short: with only long patterns looked for, none is found.
            OTPatternEngine2009.goPatternMgr.Settings("ZennoDex.Gap").nPatternTerm = OTPatternEngine2009.CPatternPlotManager.enuPatternTerm.enuPatternTermLong
            oTool.AnalyzePatternForSymbol(Nothing, oDP, Nothing, enuPeriodicity.Daily, 1)
            Assert.Empty(OTPatternEngine2009.goPatternMgr.Results("GAP", enuPeriodicity.Daily, 1).Results)

            ' Bars that all overlap hold no pattern.
            OTPatternEngine2009.goPatternMgr.Settings("ZennoDex.Gap").nPatternTerm = OTPatternEngine2009.CPatternPlotManager.enuPatternTerm.enuPatternTermAll
            oTool.AnalyzePatternForSymbol(Nothing, DailyDP("FLAT", New Date() {#3/2/2009#, #3/3/2009#, #3/4/2009#}, New Single() {10, 10.2, 10.4}, 0.5), Nothing, enuPeriodicity.Daily, 1)
            Assert.Empty(OTPatternEngine2009.goPatternMgr.Describe("FLAT", enuPeriodicity.Daily, 1))
        Finally
            oTool.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub MissingBarsAreAskedOfTheDownloadPlugIn()
        Dim sDir As String = TempDir()
        Dim tSymbol As New tSymbol
        Dim oIni As CIni = goGlobals.goIni
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "users.txt"), "ann,secret" & vbLf)
        File.WriteAllText(Path.Combine(sDir, "bars.csv"), "Symbol,Date,Open,High,Low,Close,Volume" & vbLf & "DLA,2009-03-02,16.1,16.3,15.9,16.0,1000" & vbLf & _
                          "DLA,2009-03-03,16.0,16.5,15.8,16.4,1200" & vbLf & "DLA,2009-03-04,16.4,17.0,16.2,16.9,1500" & vbLf)
        Dim oServer As New OmniDataServer.COmniDataServer("localhost", 0, Path.Combine(sDir, "users.txt"), Path.Combine(sDir, "bars.csv"))
        Try
            oServer.Start()
            ObroVia.modMain.gbAutoTesting = True
            Directory.CreateDirectory(Path.Combine(AppPath(), "Database"))
            File.WriteAllText(Path.Combine(AppPath(), "Database", "Nirvana.ini"), "[OmniData]" & vbCrLf & "GatewaySrv=localhost:" & oServer.Port & vbCrLf)
            goGlobals.goIni = New CIni(sDir & "\OT.otd", "INI")
            goGlobals.goIni.SaveData("Data", "User", "ann")
            goGlobals.goIni.SaveData("Data", "Password", "secret")
            goGlobals.SymbolDir = sDir
            goGlobals.LabMarketDate = #3/5/2009#
            goGlobals.LabModeBegin = True
            goGlobals.OnDemand = True
            Call New CSymbol().GetConfirmSymbol("DLA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, True)
            File.WriteAllLines(Path.Combine(sDir, "DLA.csv"), {"2009-03-02 00:00:00,16.1,16.3,15.9,16,1000,0"})

            ' The bars after the file's last one, up to the trade date before today (3/4), come from
            ' the download plug-in and are added to the data file.
            Dim oDP As CDP = New CDPMgr().GetDPEx("DLA", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, tSymbol, enuPeriodicity.Daily, 1, False)
            Assert.Equal(3, oDP.NumRec)
            Assert.Equal(New Single() {16, 16.4, 16.9}, oDP.ArrClose().Take(3).ToArray())
            Assert.Equal(3, File.ReadAllLines(Path.Combine(sDir, "DLA.csv")).Length)
        Finally
            oServer.Stop()
            goGlobals.OnDemand = False
            goGlobals.LabModeBegin = False
            goGlobals.SymbolDir = Nothing
            goGlobals.goIni = oIni
            Directory.Delete(sDir, True)
        End Try
    End Sub

End Class
