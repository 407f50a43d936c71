Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTCore2009

''' <summary>
''' What the start sets up: the web service (its stand-in started on a free loopback port before
''' the program), the process, seasonality and COT globals, and the vote probe of the Strategy menu.
''' </summary>
Public Class StartSetupTests
    Implements IDisposable

    ''' <summary>
    ''' The folder is unique to each instance: a GUID in "N" format is 32 hex digits without dashes.
    ''' Recorded calls and served files of one test never mix with another's, and Dispose deletes
    ''' the folder.
    ''' </summary>
    Private ReadOnly msData As String = Path.Combine(Path.GetTempPath(), "startsetup" & Guid.NewGuid().ToString("N"))
    Private moServer As HttpListener
    Private moMain As mdiMain

    ''' <summary>
    ''' xUnit creates one instance per test and calls Dispose after it, so each test gets its own
    ''' folder and cleanup.
    ''' </summary>
    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        Directory.CreateDirectory(msData)
    End Sub

    ''' <summary>
    ''' The form is disposed, then Shutdown runs, then the server is closed. Calls made at shutdown,
    ''' such as the logout the first test checks, can still be answered. Shutdown runs here even
    ''' when a test has already called it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If moMain IsNot Nothing Then moMain.Dispose()
        OT2009.modStart.Shutdown()
        If moServer IsNot Nothing Then moServer.Close()
        Directory.Delete(msData, True)
    End Sub

    ''' <summary>
    ''' The web service's stand-in on the files given (name, text, ...), then the program started.
    ''' </summary>
    Private Function Start(ByVal ParamArray asFiles() As String) As mdiMain
        ' The server is started on msData before Startup, so the program's first calls at start
        ' find it. Calls it receives are read back per operation from "<operation>.txt" in that
        ' folder by Recorded.
        moServer = WebServicesTests.StartWebServer(msData, asFiles)
        moMain = OT2009.modStart.Startup()
        moMain.Show()
        Return moMain
    End Function

    ''' <summary>
    ''' Finishes a test of StartWithSymbol, its symbol taken out of the symbol list again (the list's
    ''' first symbol is what other tests probe).
    ''' </summary>
    Private Shared Sub FinishWithSymbol(ByVal oMain As mdiMain, ByVal sDir As String, ByVal sSymbol As String)
        Finish(oMain, sDir)
        ' Symbols.otd under AppPath is shared by all tests, so the symbol added for one test is
        ' removed once it finishes.
        Dim oDB As DAO.Database = New DAO.DBEngine().OpenDatabase(AppPath() & "\Database\Symbols.otd")
        ' The symbol goes in as a PARAMETERS value instead of being joined into the SQL text.
        Dim oQuery As DAO.QueryDef = oDB.CreateQueryDef("", "PARAMETERS [p0] Text; DELETE FROM Symbols WHERE Symbol = [p0]")
        oQuery.Parameters("p0").Value = sSymbol
        oQuery.Execute()
        oDB.Close()
    End Sub

    ''' <summary>
    ''' One line per recorded call, its fields separated by tabs, as the asserts below split them.
    ''' </summary>
    Private Function Recorded(ByVal sOperation As String) As String()
        Return File.ReadAllLines(Path.Combine(msData, sOperation & ".txt"))
    End Function

    <Fact>
    Public Sub TheUsersLoginAtTheStartAndLogoutAtExitAreRecorded()
        Start()
        moMain.Close()
        OT2009.modStart.Shutdown()
        ' Single() requires exactly one login call, starting with DOWNLOAD_PROGID and a tab, with
        ' AppName between tabs further on.
        Assert.StartsWith(OTProcess2009.CDPMgr.DOWNLOAD_PROGID & vbTab, Recorded("LoginUser").Single())
        Assert.Contains(vbTab & AppName() & vbTab, Recorded("LoginUser")(0))
        Assert.StartsWith(OTProcess2009.CDPMgr.DOWNLOAD_PROGID & vbTab, Recorded("LogoutUser").Single())
    End Sub

    <Fact>
    Public Sub RegistrationFindsNoSubscriptionAndTheLicenceStays()
        Start()
        ' Registration's dialog is modal and PerformClick blocks until it closes, so a timer
        ' closes any modal form from inside its loop.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(o) o.Modal)?.Close()
        oTimer.Start()
        moMain.mnuHelpRegistration.PerformClick()
        oTimer.Stop()
        Assert.Equal("Not subscribed: Unregistered", moMain.sbMain.Text)
        Assert.False(OTCore2009.modMain.goSecurity.AuthorizedRT())
    End Sub

    <Fact>
    Public Sub ANewMessageReachesTheNotifyWindowOnce()
        ' One administrative message for customer 0, the unregistered program's number.
        Start("messages.txt", "0" & vbTab & "3")
        ' Lowering the periodic tasks' interval makes the message check happen well within the
        ' 10-second wait below.
        moMain.tmrPeriodicTasksInterval = 20
        Dim oWatch As Stopwatch = Stopwatch.StartNew()
        ' Pumps messages until a notify window appears or 10 seconds pass.
        Do While oWatch.Elapsed.TotalSeconds < 10 AndAlso Not Application.OpenForms.OfType(Of OTWeb2009.frmMessageNotify)().Any()
            Application.DoEvents()
        Loop
        ' Later ticks tell nothing more.
        Do While oWatch.Elapsed.TotalSeconds < 1
            Application.DoEvents()
        Loop
        Dim oNotify As Form = Application.OpenForms.OfType(Of OTWeb2009.frmMessageNotify)().Single()
        Try
            ' The window sits in the main window's bottom-right corner: its Location is (Right -
            ' Width, Bottom - Height).
            Assert.Equal(New Point(moMain.Right - oNotify.Width, moMain.Bottom - oNotify.Height), oNotify.Location)
            ' LinkLabel derives from Label, so OfType(Of Label) includes link labels; they are
            ' filtered out to reach the plain text label.
            Assert.Contains("Administrative: 1", oNotify.Controls.OfType(Of Label)().First(Function(o) Not TypeOf o Is LinkLabel).Text)
        Finally
            oNotify.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnExecutedOrderGoesToTheTradeLog()
        Start()
        Dim oOrder As New OTBrokerageUtility2009.COrder With {.Symbol = "IBM", .Country = "US", .Exchange = "NYSE", .AccountName = "Acct", .ExecutionDate = #1/9/2026#, _
            .OrderAction = IOrder.enuOrderAction.Buy, .OrderType = IOrder.enuOrderType.Limit, .QuantityFilled = 100, .ExecutionPrice = 110.25, .Commission = 1}
        ' Called directly through IOrderEventsNotify on the broker manager's utility, as an
        ' execution report would reach it.
        CType(goBrokerManager.OTUtility, IOrderEventsNotify).OrderExecuted(oOrder)
        ' Substring(0, 23) covers "2026-01-09T00:00:00", 19 characters, then a tab, "0" and two
        ' tabs: 19 + 4 = 23.
        Assert.Equal("2026-01-09T00:00:00" & vbTab & "0" & vbTab & vbTab, Recorded("SetOrderExecutionByProductEx").Single().Substring(0, 23))
        ' The last field 11025 is 100 filled × 110.25.
        Assert.EndsWith(vbTab & "100" & vbTab & "110.25" & vbTab & "1" & vbTab & "11025", Recorded("SavePositionTransaction").Single())
        Assert.Contains(vbTab & "Acct" & vbTab & "IBM" & vbTab & "US" & vbTab & "NYSE" & vbTab, Recorded("SavePositionTransaction")(0))
    End Sub

    <Fact>
    Public Sub TheStartGivesTheSeriesTheirSeasonalFigures()
        Dim sDir As String = Path.Combine(msData, "Data")
        ' Month-end bars with closes 100, 110, 99 and 99, each line being date, open, high, low,
        ' close, then 1000 and 0.
        Dim oMain As mdiMain = StartWithSymbol(sDir, "SEAS", {"2008-12-31 00:00:00,100,100,100,100,1000,0", "2009-01-30 00:00:00,110,110,110,110,1000,0",
                "2009-02-27 00:00:00,99,99,99,99,1000,0", "2009-03-31 00:00:00,99,99,99,99,1000,0"}, "Seasons")
        Try
            Assert.IsType(Of OTProcess2009.CProcessLib)(ObroVia.modMain.goProcess)
            Assert.NotNull(OTProcess2009.modMain.goCOTData)
            ' The daily series' months give the figures; the weekly series, loaded after, carries them.
            Dim tSymbol As New tSymbol
            OTProcess2009.modMain.goSeasonality.Update(ObroVel.modMain.goDPMgr.GetDPEx("SEAS", "", "", enuSymbolType.stNONE, tSymbol, enuPeriodicity.Daily, 1, False))
            Dim oWeekly As COTDPBase = ObroVel.modMain.goDPMgr.GetDPEx("SEAS", "", "", enuSymbolType.stNONE, tSymbol, enuPeriodicity.Weekly, 1, False)
            ' 100 at December's end to 110 at January's is +10%, compared to three decimals.
            Assert.Equal(10.0F, CType(oWeekly.SeasonalityData(), OTProcess2009.CSeasonalityData).MonthlyChange(1), 3)
        Finally
            FinishWithSymbol(oMain, sDir, "SEAS")
        End Try
    End Sub

    <Fact>
    Public Sub VoteProbeShowsEachBlocksVoteOnTheProfilesFirstSymbol()
        ' The symbol list's first symbol, closes 100, 98, 97: the system buys on bars 1 and 2, the vote and
        ' the orders go long on bar 1 only.
        Dim sDir As String = Path.Combine(msData, "Data")
        Dim oMain As mdiMain = StartWithSymbol(sDir, "A0VP", {"2009-03-02 00:00:00,100,100,100,100,1000,0", "2009-03-03 00:00:00,99,99,98,98,1000,0",
                "2009-03-04 00:00:00,98,98,97,97,1000,0"}, "Probe")
        Try
            SaveSystem("DipBuyer", "Dim anSig(SymbolData.NumRec - 1) As Integer" & vbCrLf &
                "For n As Integer = 1 To SymbolData.NumRec - 1" & vbCrLf &
                "    If SymbolData.Close(n) < SymbolData.Close(n - 1) Then anSig(n) = enuSignals.Buy" & vbCrLf &
                "Next" & vbCrLf & "Return anSig")
            SaveStrategy("Probed", 0, 0, 0)
            ' The fifth top-level menu is clicked before its Vote Probe submenu is used, as
            ' opening it by hand would.
            oMain.Menu.MenuItems(4).PerformClick()
            oMain.mnuStrategyVoteProbe.MenuItems.Cast(Of MenuItem)().Single(Function(o) o.Text = "Probed").PerformClick()
            Dim frm As OTVotingEngine2009.frmStrategyMain = Application.OpenForms.OfType(Of OTVotingEngine2009.frmStrategyMain)().Single()
            Try
                ' The probe is shown for the last bar, 3/4/2009.
                Assert.Equal("Advisor voting for " & Format(#3/4/2009#, "Long Date"), frm.lblAdvisorVoting.Text)
                Assert.Equal(enuSignals.BuySignal, CType(frm.pnlFlowChart.Controls("Systems"), OTVotingEngine2009.ctlBlock).FirstSignal)
                Assert.Equal(enuSignals.NeutalSignal, CType(frm.pnlFlowChart.Controls("Vote"), OTVotingEngine2009.ctlBlock).FirstSignal)
                Assert.Equal(enuSignals.NeutalSignal, CType(frm.pnlFlowChart.Controls("Orders"), OTVotingEngine2009.ctlBlock).FirstSignal)
            Finally
                frm.Close()
            End Try
        Finally
            FinishWithSymbol(oMain, sDir, "A0VP")
        End Try
    End Sub

    <Fact>
    Public Sub AnOmniPilotScriptReadsTheOpenProfilesNameThroughWalkForward()
        Dim oProfile As New CProfile With {.Name = "PilotProfile"}
        Dim sScript As String = AppPath() & "\VBA\OmniPilot\Pilot.txt"
        Dim sMark As String = Path.Combine(msData, "mark.txt")
        Directory.CreateDirectory(AppPath() & "\VBA\OmniPilot")
        File.WriteAllText(sScript, "#OmniPilot" & vbCrLf & "Public Sub Mark(ByVal sPath As String)" & vbCrLf &
                          "    System.IO.File.WriteAllText(sPath, WalkForward.ProfileName)" & vbCrLf & "End Sub" & vbCrLf)
        Start()
        Try
            ' The profile is saved and opened before OmniPilot starts, so the script's
            ' WalkForward.ProfileName reads "PilotProfile".
            oProfile.Save()
            moMain.OpenProfile("PilotProfile")
            moMain.mnuToolsOmniPilot.PerformClick()
            Dim oPilot As Form = Application.OpenForms.OfType(Of OmniPilot2009.frmMain)().Single()
            Assert.True(OmniPilot2009.modMain.goIDE.Invoke("_modPilot", "Mark", New Object() {sMark}))
            oPilot.Close()
            Assert.Equal("PilotProfile", File.ReadAllText(sMark))
        Finally
            File.Delete(sScript)
            ' ProfileDatabase uses backslashes; they become the platform's separator before the
            ' delete.
            File.Delete(oProfile.ProfileDatabase.Replace("\"c, Path.DirectorySeparatorChar))
        End Try
    End Sub

End Class
