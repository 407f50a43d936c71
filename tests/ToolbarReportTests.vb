Imports System.IO
Imports System.Reflection
Imports Xunit
Imports BradaTia
Imports OTToolbars2009
Imports ObroVia
Imports OTVotingEngine2009
Imports RalviVio

''' <summary>
''' The toolbars (022, through CToolBars as the main window's Toolbar item reaches them) and the symbol
''' performance report (008).
''' </summary>
Public Class ToolbarReportTests
    Implements IDisposable

    ''' <summary>
    ''' A folder name made unique per test-class instance, so each test's symbol data lands in a
    ''' fresh temp folder; Dispose deletes it through Finish only after NewReportSetup has used it.
    ''' </summary>
    Private ReadOnly msData As String = Path.Combine(Path.GetTempPath(), "ReportTests_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Set only by NewReportSetup; Dispose takes a value here as the sign that the program was
    ''' started and must be shut down.
    ''' </summary>
    Private moMain As OTCore2009.mdiMain

    ''' <summary>
    ''' Runs before each test: turns on the auto-testing flag and gives the globals a new CIni and
    ''' the mouse a new CBusy, which the toolbar and seasonality tests use without starting the
    ''' program.
    ''' </summary>
    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        goGlobals.goIni = New CIni()
        ObroVia.modMain.goMouse = New CBusy
    End Sub

    ''' <summary>
    ''' Calls the protected On&lt;event&gt; method of Control by reflection (sEvent "MouseDown"
    ''' calls OnMouseDown), so the control's handlers run as for a single left-button click at (nX,
    ''' nY), with no real input needed.
    ''' </summary>
    Private Shared Sub RaiseMouse(ByVal sEvent As String, ByVal oCtrl As Control, ByVal nX As Integer, ByVal nY As Integer)
        GetType(Control).GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCtrl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, nX, nY, 0)})
    End Sub

    ''' <summary>
    ''' The toolbars, with no image saved yet.
    ''' </summary>
    Private Shared Function NewToolBars(ByVal sFolder As String) As CToolBars
        ' The image folder is removed first, so a test can count the files it made, or check that
        ' none was made, from nothing.
        If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
        NewToolBars = New CToolBars
        NewToolBars.Initialize(Nothing)
    End Function

    ''' <summary>
    ''' The ScreenShot toolbar is shown before every lookup, so its form and its buttons, found by
    ''' control name, are there each time a capture is armed.
    ''' </summary>
    Private Shared Function SnapButton(ByVal oTBs As CToolBars, ByVal sButton As String) As Button
        oTBs.ShowToolBar("ScreenShot")
        Return CType(oTBs.Item("ScreenShot").Form.Controls(sButton), Button)
    End Function

    <Fact>
    Public Sub ToolbarsShownHiddenAndTheirPlacesKept()
        ' The first instance shows, moves and turns the ScreenShot toolbar vertical, then hides
        ' Seasonality; Terminate must keep these, since the second instance checks them after its
        ' own Initialize.
        Dim oTBs As New CToolBars
        oTBs.Initialize(Nothing)
        oTBs.ShowToolBar("ScreenShot")
        oTBs.Item("ScreenShot").Form.Location = New Point(123, 45)
        oTBs.Item("ScreenShot").Vertical = True
        Assert.True(oTBs.Item("ScreenShot").Form.Visible)
        oTBs.HideToolBar("Seasonality")
        oTBs.Terminate()

        oTBs = New CToolBars
        oTBs.Initialize(Nothing)
        Assert.True(oTBs.Item("ScreenShot").Form.Visible)
        Assert.Equal(New Point(123, 45), oTBs.Item("ScreenShot").Form.Location)
        Assert.True(oTBs.Item("ScreenShot").Vertical)
        Assert.False(oTBs.Item("Seasonality").Form.Visible)
        oTBs.HideToolBar("ScreenShot")
        Assert.False(oTBs.Item("ScreenShot").Form.Visible)
        oTBs.Terminate()
    End Sub

    <Fact>
    Public Sub SnapshotCapturesAWindowAndKeepsTheNewestFour()
        ' The toolbar writes its snapshots to _NSImg under the application path, the folder
        ' NewToolBars clears.
        Dim sFolder As String = Path.Combine(AppPath(), "_NSImg")
        Dim oTBs As CToolBars = NewToolBars(sFolder)
        Using frmChart As New Form With {.Size = New Size(220, 140)}
            frmChart.Show()
            ' Each pass arms a window capture with the button, then moves, presses and releases
            ' over the form to pick it: five captures in all.
            For n As Integer = 1 To 5
                SnapButton(oTBs, "cmdCaptureWindowSmall").PerformClick()
                RaiseMouse("MouseMove", frmChart, 10, 10)
                RaiseMouse("MouseDown", frmChart, 10, 10)
                RaiseMouse("MouseUp", frmChart, 10, 10)
            Next
        End Using
        oTBs.Terminate()
        ' Five captures leave four .png files, and any kept file has the form's 220 x 140 size.
        Dim asFiles() As String = Directory.GetFiles(sFolder, "*.png")
        Assert.Equal(4, asFiles.Length)
        Using oImage As Image = Image.FromFile(asFiles(0))
            Assert.Equal(New Size(220, 140), oImage.Size)
        End Using
    End Sub

    <Fact>
    Public Sub SnapshotRefusesARegionWithNoSize()
        Dim sFolder As String = Path.Combine(AppPath(), "_NSImg")
        Dim oTBs As CToolBars = NewToolBars(sFolder)
        Using frmChart As New Form With {.Size = New Size(220, 140)}
            frmChart.Show()
            ' Press and release at the same point, (30, 20), make a region 0 wide and 0 high,
            ' which saves nothing, so the folder is still missing.
            SnapButton(oTBs, "cmdCaptureRegionSmall").PerformClick()
            RaiseMouse("MouseDown", frmChart, 30, 20)
            RaiseMouse("MouseUp", frmChart, 30, 20)
            Assert.False(Directory.Exists(sFolder))

            ' From (30, 20) to the release at (80, 50) the region is 80 - 30 = 50 wide and 50 - 20
            ' = 30 high, the size the saved image must have.
            SnapButton(oTBs, "cmdCaptureRegionSmall").PerformClick()
            RaiseMouse("MouseDown", frmChart, 30, 20)
            RaiseMouse("MouseMove", frmChart, 60, 40)
            RaiseMouse("MouseUp", frmChart, 80, 50)
        End Using
        oTBs.Terminate()
        Using oImage As Image = Image.FromFile(Directory.GetFiles(sFolder, "*.png")(0))
            Assert.Equal(New Size(50, 30), oImage.Size)
        End Using
    End Sub

    <Fact>
    Public Sub SeasonalityToolbarShowsTheSymbolsMonths()
        ' Month ends of ABC: January +10% (100 to 110), February -10% (110 to 99); March is still open.
        Dim oTradePeriod As INSTradePeriodPC = goTradePeriodMgr.GetReference("ABC", "US", "", enuPeriodicity.enuPeriodDaily, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
        ' Four daily bars, each with open, high, low and close at its close and no volume, dated
        ' on month ends so each close ends a month.
        Dim oDP As New CDP
        oDP.Initialize("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.enuPeriodDaily, 1, oTradePeriod, Nothing, Nothing, Nothing)
        Dim afClose() As Single = {100, 110, 99, 99}
        Dim adDate() As Date = {#12/31/2007#, #1/31/2008#, #2/29/2008#, #3/3/2008#}
        For nBar As Integer = 0 To 3
            oDP.AddBar(adDate(nBar), nBar, afClose(nBar), afClose(nBar), afClose(nBar), afClose(nBar), 0, 0, False)
        Next
        ' The seasonality data is built from the series (Initialize, Update, Terminate in that
        ' order) before the toolbar reads it.
        Dim oSeason As New OTProcess2009.CSeasonality
        oSeason.Initialize()
        oSeason.Update(oDP)
        oSeason.Terminate()

        Dim oTBs As New CToolBars
        ' Passes a CToolbarExecute where the other tests pass Nothing; the button click must then
        ' open exactly one frmSeasonality, or Single throws.
        oTBs.Initialize(New OTCore2009.CToolbarExecute)
        oTBs.ShowToolBar("Seasonality")
        CType(oTBs.Item("Seasonality").Form.Controls("cmdSeasonalitySmall"), Button).PerformClick()
        Dim frmTool As frmSeasonality = Application.OpenForms.OfType(Of frmSeasonality)().Single()
        ' The symbol is typed in lower case, while the series was stored as ABC.
        frmTool.txtSymbol.Text = "abc"
        frmTool.cmdShow.PerformClick()
        Dim oMonths As DataTable = CType(frmTool.grdMonths.DataSource, DataTable)
        ' The row's items must match in value and type: a month name, a Single change and a Short
        ' third column, 1 for January and 0 for March.
        Assert.Equal(New Object() {MonthName(1), 10.0F, 1S}, oMonths.Rows(0).ItemArray)
        ' 99 / 110 - 1 is not exactly -0.1 as a Single, so February is compared to three decimal
        ' places.
        Assert.Equal(-10.0F, CSng(oMonths.Rows(1)(1)), 3)
        Assert.Equal(0S, oMonths.Rows(2)(2))
        goGlobals.goSeasonalityModule.Dispose()
        oTBs.Terminate()
    End Sub

    ''' <summary>
    ''' The report set-up as File > Report opens it on a profile, SREP ticked, over strategy Trend: its
    ''' system buys on bar 1 and gets out on 3, sells short on 4 and gets out on 6, buys on 7 and
    ''' gets out on the last bar, 9, of SREP's ten daily bars (open 10 + bar, close 10 + 1.5 bar).
    ''' </summary>
    Private Function NewReportSetup() As frmReportSetup
        ' Bar n has open 10 + n, high 12 + 2n, low 9 + n and close 10 + 1.5n; dates skip from each
        ' Friday to Monday, so bars 0 to 9 run from 3/2/2009 to 3/13/2009.
        Dim asBars(9) As String
        Dim dDay As Date = #3/2/2009#
        For nBar As Integer = 0 To 9
            asBars(nBar) = String.Join(",", dDay.ToString("yyyy-MM-dd"), 10 + nBar, 12 + 2 * nBar, 9 + nBar, 10 + 1.5 * nBar, 0, 0)
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        moMain = StartWithSymbol(msData, "SREP", asBars, "ReportTests")
        SaveSystem("Swings", "Dim anSig(SymbolData.NumRec - 1) As Integer" & vbCrLf &
            "anSig(1) = enuSignals.Buy : anSig(3) = enuSignals.enuSignalsExit" & vbCrLf &
            "anSig(4) = enuSignals.Short : anSig(6) = enuSignals.enuSignalsExit" & vbCrLf &
            "anSig(7) = enuSignals.Buy : anSig(9) = enuSignals.enuSignalsExit" & vbCrLf & "Return anSig")
        ' One trade of its own is enough for the Systems block, and zeros leave the Orders block
        ' with no stop loss or profit target.
        SaveStrategy("Trend", 1, 0, 0)
        NewReportSetup = New frmReportSetup
        NewReportSetup.Initialize("", "Test", New String() {"Trend"}, New enuPeriodicity() {enuPeriodicity.enuPeriodDaily}, New Short() {1}, Nothing)
        ' SREP has to be in the set-up's symbol list for IndexOf to find it and the item to be
        ' ticked.
        NewReportSetup.lstSymbols.SetItemChecked(NewReportSetup.lstSymbols.Items.IndexOf("SREP"), True)
        NewReportSetup.Show()
    End Function

    ''' <summary>
    ''' Called after each test; only the report tests start the program, so only they shut it down
    ''' and delete the data folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If moMain IsNot Nothing Then Finish(moMain, msData)
    End Sub

    ''' <summary>
    ''' The rows the symbol report opened by the set-up shows, the report closed.
    ''' </summary>
    Private Shared Function OpenedReport(ByRef asSymbols() As String) As DataTable
        ' The report is taken to be the form opened last; its symbol list and its viewer's
        ' DataTable are read before the form is closed.
        Dim frmReport As Form = Application.OpenForms.Cast(Of Form)().Last()
        Dim oList As ListBox = CType(frmReport.Controls("lstSymbols"), ListBox)
        asSymbols = oList.Items.Cast(Of String)().ToArray()
        OpenedReport = CType(CType(frmReport.Controls("crvReport"), CrystalDecisions.Windows.Forms.CrystalReportViewer).ReportSource, DataTable)
        frmReport.Close()
    End Function

    <Fact>
    Public Sub ReportSetupRefusesAStartAfterTheEnd()
        Using frmSetup As frmReportSetup = NewReportSetup()
            ' The count of open forms before OK shows whether the set-up opened a report: with the
            ' start after the end, it opens none.
            Dim nForms As Integer = Application.OpenForms.Count
            frmSetup.dtpStart.Value = #3/13/2009#
            frmSetup.dtpEnd.Value = #3/2/2009#
            frmSetup.cmdOK.PerformClick()
            Assert.Equal(nForms, Application.OpenForms.Count)

            ' No trade is entered on the first day.
            frmSetup.dtpStart.Value = #3/2/2009#
            ' With start and end both 3/2/2009 a report opens, listing SREP, but it has no rows.
            frmSetup.cmdOK.PerformClick()
            Dim asSymbols() As String = Nothing
            Assert.Equal(0, OpenedReport(asSymbols).Rows.Count)
            Assert.Equal(New String() {"SREP"}, asSymbols)
        End Using
    End Sub

    <Fact>
    Public Sub ReportSumsTheSymbolsTrades()
        Using frmSetup As frmReportSetup = NewReportSetup()
            frmSetup.dtpStart.Value = #3/2/2009#
            frmSetup.dtpEnd.Value = #3/13/2009#
            frmSetup.cmdOK.PerformClick()
            Dim oRow As DataRow = OpenedReport(Nothing).Rows(0)
            ' Each filled at the next bar's open: +2 (long 12 to 14), -2 (short 15 to 17), +5.5 (long
            ' 18 to the last close, 23.5).
            Assert.Equal(New Object() {"Trend", 5.5, 3, 2, -2.0, 2.0}, oRow.ItemArray)
        End Using
    End Sub

    <Fact>
    Public Sub ReportRunsASystemThatCallsTheIndicatorFunctions()
        ' The indicator functions the script calls are set up before any report runs it.
        OTLanguage2009._modIndicators._Initialize(Nothing)
        Using frmSetup As frmReportSetup = NewReportSetup()
            ' SaveSystem deletes every system script first, so strategy Trend now runs Averages in
            ' place of Swings.
            SaveSystem("Averages", "Dim anSig(SymbolData.NumRec - 1) As Integer" & vbCrLf &
                "anSig(Array.FindIndex(MovingAverageSimple(3), Function(f) f >= 13)) = enuSignals.Buy" & vbCrLf &
                "anSig(Array.FindIndex(HighestHigh(3), Function(f) f >= 26)) = enuSignals.enuSignalsExit" & vbCrLf & "Return anSig")
            frmSetup.dtpStart.Value = #3/2/2009#
            frmSetup.dtpEnd.Value = #3/13/2009#
            frmSetup.cmdOK.PerformClick()
            ' The 3-bar average of the closes reaches 13 on bar 3, the 3-bar highest high 26 on bar 7:
            ' long at bar 4's open, 14, out at bar 8's, 18.
            Assert.Equal(New Object() {"Trend", 4.0, 1, 1, 0.0, 0.0}, OpenedReport(Nothing).Rows(0).ItemArray)
        End Using
    End Sub

End Class
