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

    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        goGlobals.goIni = New CIni()
        ObroVia.modMain.goMouse = New CBusy
    End Sub

    Private Shared Sub RaiseMouse(ByVal sEvent As String, ByVal oCtrl As Control, ByVal nX As Integer, ByVal nY As Integer)
        GetType(Control).GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCtrl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, nX, nY, 0)})
    End Sub

    ''' <summary>
    ''' The toolbars, with no image saved yet.
    ''' </summary>
    Private Shared Function NewToolBars(ByVal sFolder As String) As CToolBars
        If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
        NewToolBars = New CToolBars
        NewToolBars.Initialize(Nothing)
    End Function

    Private Shared Function SnapButton(ByVal oTBs As CToolBars, ByVal sButton As String) As Button
        oTBs.ShowToolBar("ScreenShot")
        Return CType(oTBs.Item("ScreenShot").Form.Controls(sButton), Button)
    End Function

    <Fact>
    Public Sub ToolbarsShownHiddenAndTheirPlacesKept()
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
        Dim sFolder As String = Path.Combine(AppPath(), "_NSImg")
        Dim oTBs As CToolBars = NewToolBars(sFolder)
        Using frmChart As New Form With {.Size = New Size(220, 140)}
            frmChart.Show()
            For n As Integer = 1 To 5
                SnapButton(oTBs, "cmdCaptureWindowSmall").PerformClick()
                RaiseMouse("MouseMove", frmChart, 10, 10)
                RaiseMouse("MouseDown", frmChart, 10, 10)
                RaiseMouse("MouseUp", frmChart, 10, 10)
            Next
        End Using
        oTBs.Terminate()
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
            SnapButton(oTBs, "cmdCaptureRegionSmall").PerformClick()
            RaiseMouse("MouseDown", frmChart, 30, 20)
            RaiseMouse("MouseUp", frmChart, 30, 20)
            Assert.False(Directory.Exists(sFolder))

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
        Dim oDP As New CDP
        oDP.Initialize("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.enuPeriodDaily, 1, oTradePeriod, Nothing, Nothing, Nothing)
        Dim afClose() As Single = {100, 110, 99, 99}
        Dim adDate() As Date = {#12/31/2007#, #1/31/2008#, #2/29/2008#, #3/3/2008#}
        For nBar As Integer = 0 To 3
            oDP.AddBar(adDate(nBar), nBar, afClose(nBar), afClose(nBar), afClose(nBar), afClose(nBar), 0, 0, False)
        Next
        Dim oSeason As New OTProcess2009.CSeasonality
        oSeason.Initialize()
        oSeason.Update(oDP)
        oSeason.Terminate()

        Dim oTBs As New CToolBars
        oTBs.Initialize(New OTCore2009.CToolbarExecute)
        oTBs.ShowToolBar("Seasonality")
        CType(oTBs.Item("Seasonality").Form.Controls("cmdSeasonalitySmall"), Button).PerformClick()
        Dim frmTool As frmSeasonality = Application.OpenForms.OfType(Of frmSeasonality)().Single()
        frmTool.txtSymbol.Text = "abc"
        frmTool.cmdShow.PerformClick()
        Dim oMonths As DataTable = CType(frmTool.grdMonths.DataSource, DataTable)
        Assert.Equal(New Object() {MonthName(1), 10.0F, 1S}, oMonths.Rows(0).ItemArray)
        Assert.Equal(-10.0F, CSng(oMonths.Rows(1)(1)), 3)
        Assert.Equal(0S, oMonths.Rows(2)(2))
        goGlobals.goSeasonalityModule.Dispose()
        oTBs.Terminate()
    End Sub

    ''' <summary>
    ''' The strategy run the reporting engine is handed: on IBM's ten daily bars (open 10 + bar,
    ''' close 10 + 1.5 bar), a long from bar 1 to 3, a short from 4 to 6, and a long from 7
    ''' (posted at 16.5) to the last bar.
    ''' </summary>
    Private Shared Function RunStrategy(ByVal sStrategy As String, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oDP As CNSDPBase) As CSignalsExBase
        Dim oTradePeriod As INSTradePeriodPC = goTradePeriodMgr.GetReference(sSymbol, "US", "", nPeriodicity, nCompression, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
        Dim oSeries As New CDP
        oSeries.Initialize(sSymbol, "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, nPeriodicity, nCompression, oTradePeriod, Nothing, Nothing, Nothing)
        Dim dDay As Date = #3/2/2009 9:30:00 AM#
        For nBar As Integer = 0 To 9
            oSeries.AddBar(dDay, oTradePeriod.ConvertDateToTBO(dDay), 10 + nBar, 12 + 2 * nBar, 9 + nBar, 10 + 1.5F * nBar, 0, 0, False)
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        oDP = oSeries
        Dim oSignals As New CSignals
        If sSymbol <> "IBM" Then Return oSignals
        oSignals.AddSignal(enuSignals.Buy, 1)
        oSignals.AddSignal(enuSignals.enuSignalsExit, 3)
        oSignals.AddSignal(enuSignals.Short, 4)
        oSignals.AddSignal(enuSignals.enuSignalsExit, 6)
        oSignals.AddSignal(enuSignals.Buy, 16.5F, 7)
        oSignals.AddSignal(enuSignals.enuSignalsExit, 9)
        Return oSignals
    End Function

    ''' <summary>
    ''' The report set-up as the Report item opens it, over IBM and MSFT, with one strategy.
    ''' </summary>
    Private Shared Function NewReportSetup() As frmReportSetup
        Dim oEngine As New CReportingEngineLib
        oEngine.Initialize(New String() {"IBM", "MSFT"}, AddressOf RunStrategy)
        NewReportSetup = New frmReportSetup
        NewReportSetup.Initialize("", "Test", New String() {"Trend"}, New enuPeriodicity() {enuPeriodicity.enuPeriodDaily}, New Short() {1}, Nothing)
        NewReportSetup.Show()
    End Function

    ''' <summary>
    ''' The rows the symbol report opened by the set-up shows, the report closed.
    ''' </summary>
    Private Shared Function OpenedReport(ByRef asSymbols() As String) As DataTable
        Dim frmReport As Form = Application.OpenForms.Cast(Of Form)().Last()
        Dim oList As ListBox = CType(frmReport.Controls("lstSymbols"), ListBox)
        asSymbols = oList.Items.Cast(Of String)().ToArray()
        OpenedReport = CType(CType(frmReport.Controls("crvReport"), CrystalDecisions.Windows.Forms.CrystalReportViewer).ReportSource, DataTable)
        frmReport.Close()
    End Function

    <Fact>
    Public Sub ReportSetupRefusesAStartAfterTheEnd()
        Using frmSetup As frmReportSetup = NewReportSetup()
            Dim nForms As Integer = Application.OpenForms.Count
            frmSetup.lstSymbols.SetItemChecked(1, True)
            frmSetup.dtpStart.Value = #3/13/2009#
            frmSetup.dtpEnd.Value = #3/2/2009#
            frmSetup.cmdOK.PerformClick()
            Assert.Equal(nForms, Application.OpenForms.Count)

            frmSetup.dtpStart.Value = #3/2/2009#
            frmSetup.cmdOK.PerformClick()
            Dim asSymbols() As String = Nothing
            Assert.Equal(0, OpenedReport(asSymbols).Rows.Count)
            Assert.Equal(New String() {"MSFT"}, asSymbols)
        End Using
    End Sub

    <Fact>
    Public Sub ReportSumsTheSymbolsTrades()
        Using frmSetup As frmReportSetup = NewReportSetup()
            frmSetup.lstSymbols.SetItemChecked(0, True)
            frmSetup.dtpStart.Value = #3/2/2009#
            frmSetup.dtpEnd.Value = #3/13/2009#
            frmSetup.cmdOK.PerformClick()
            Dim oRow As DataRow = OpenedReport(Nothing).Rows(0)
            ' +2 (12 to 14), -2 (short 15 to 17), +7 (16.5 to the last close, 23.5).
            Assert.Equal(New Object() {"Trend", 7.0, 3, 2, -2.0, 2.0}, oRow.ItemArray)
        End Using
    End Sub

End Class
