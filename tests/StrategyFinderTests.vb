Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009
Imports OTStrategyWizard2009

''' <summary>
''' The Strategy Finder (005) as the main window opens it on a profile, its runs through the
''' program's strategy run: a system script that buys the first bar of each round of ten and gets
''' out on its last, voted and traded by an Orders block whose stop loss and profit target are
''' the experiment's parameters.
''' </summary>
Public Class StrategyFinderTests
    Implements IDisposable

    Private Const STRATEGY As String = "Stops"
    Private Shared ReadOnly msDir As String = AppPath() & "\StrategyWizard"
    Private ReadOnly msData As String = Path.Combine(Path.GetTempPath(), "StrategyFinderTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly moMain As OTCore2009.mdiMain

    Public Sub New()
        ' Three rounds of ten closes, each starting at 100; a bar opens at the close before it.
        Dim afClose() As Single = {100, 102, 104, 97, 106, 111, 108, 112, 116, 111,
                                   100, 95, 103, 106, 94, 108, 112, 104, 99, 101,
                                   100, 104, 98, 109, 97, 113, 100, 118, 102, 120}
        Dim asBars(afClose.Length - 1) As String
        Dim dDay As Date = #3/2/2009#
        For nBar As Integer = 0 To afClose.Length - 1
            Dim fOpen As Single = If(nBar = 0, 100, afClose(nBar - 1))
            asBars(nBar) = String.Join(",", dDay.ToString("yyyy-MM-dd"), fOpen, Math.Max(fOpen, afClose(nBar)), Math.Min(fOpen, afClose(nBar)), afClose(nBar), 1000, 0)
            dDay = dDay.AddDays(If(dDay.DayOfWeek = DayOfWeek.Friday, 3, 1))
        Next
        Directory.CreateDirectory(msDir.Replace("\"c, Path.DirectorySeparatorChar))
        File.Delete((msDir & "\StrategyWizard.otd").Replace("\"c, Path.DirectorySeparatorChar))
        If Directory.Exists(CStrategyManager.StrategiesPath()) Then Directory.Delete(CStrategyManager.StrategiesPath(), True)
        moMain = StartWithSymbol(msData, "SFIND", asBars, "StrategyFinderTests")
        Using oIni As New CIni(goProfile.ProfileDatabase, "INI")
            oIni.SaveData("Analyze", "BTLength", 20)
            oIni.SaveData("Analyze", "FTLength", 10)
        End Using
        SaveSystem("Rounds", "Dim anSig(SymbolData.NumRec - 1) As Integer" & vbCrLf &
            "For n As Integer = 0 To SymbolData.NumRec - 1" & vbCrLf &
            "    If n Mod 10 = 0 Then anSig(n) = enuSignals.Buy" & vbCrLf &
            "    If n Mod 10 = 9 Then anSig(n) = enuSignals.enuSignalsExit" & vbCrLf &
            "Next" & vbCrLf & "Return anSig")
        SaveStrategy(STRATEGY, 1, 5, 10)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Finish(moMain, msData)
    End Sub

    Private Shared Function NewParam(ByVal sSetting As String, ByVal fMin As Single, ByVal fMax As Single, ByVal fIncrement As Single) As CParam
        Return New CParam With {.asParam = {STRATEGY, "Orders", sSetting}, .fMin = fMin, .fMax = fMax, .fIncrement = fIncrement, .fValue = fMin}
    End Function

    ''' <summary>
    ''' The Strategy Finder opened as the main window's Strategy Finder item opens it, on an
    ''' experiment of stop loss 2 to 6 by 2 and profit target 5 to 15 by 5.
    ''' </summary>
    Private Shared Function OpenFinder() As frmStrategyFinder
        Dim oExperiment As New CExperiment With {.Strategy = STRATEGY}
        oExperiment.Add(NewParam("StopLossPct", 2, 6, 2))
        oExperiment.Add(NewParam("ProfitTargetPct", 5, 15, 5))
        oExperiment.SaveExperiment(True)
        Dim oLib As New CStrategyFinderLib
        oLib.Display()
        Return oLib.Form
    End Function

    ''' <summary>
    ''' Acts on the dialog of type T once it is shown (a modal dialog runs its own message loop).
    ''' </summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal fnAct As Action(Of T))
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oDialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(o) o.Visible)
                                    If oDialog Is Nothing Then Exit Sub
                                    oTimer.Stop()
                                    fnAct(oDialog)
                                End Sub
        oTimer.Start()
    End Sub

    Private Shared Function Row(ByVal oExperiment As CExperiment, ByVal fStop As Single, ByVal fTarget As Single) As DataRow
        Return oExperiment.mdtStatistics.Select("[Param 0] = " & fStop & " AND [Param 1] = " & fTarget)(0)
    End Function

    <Fact>
    Public Sub ExhaustiveRunTriesEveryValueAndWorksOutEachRowsTrades()
        Dim sOutput As String = (msDir & "\StrategyWizard.txt").Replace("\"c, Path.DirectorySeparatorChar)
        File.Delete(sOutput)
        Dim oForm As frmStrategyFinder = OpenFinder()
        Try
            oForm.cmdRun.PerformClick()
            Assert.Equal(9, oForm.Experiment.mdtStatistics.Rows.Count)
            ' The output file has a line of column names and a line for each row.
            Assert.Equal(10, File.ReadAllLines(sOutput).Length)
            ' Stop 4%, target 10%: each round is bought on its first bar and filled at the next open,
            ' 100. The first round's close reaches 111 (+11%) on bar 5, sold at bar 6's open, 111; the
            ' second's falls to 95 (-5%) on bar 11, sold at 95: 1.11 x 0.95 = +5.45% in the back test.
            ' The forward test's round reaches 113 on bar 25, sold at 113.
            Dim oRow As DataRow = Row(oForm.Experiment, 4, 10)
            Assert.Equal(2.0, oRow("BT NT"))
            Assert.Equal(5.45, CDbl(oRow("BT Prof %")), 3)
            Assert.Equal(50.0, CDbl(oRow("BT HR")), 3)
            Assert.Equal(13.0, CDbl(oRow("FT Prof %")), 3)
            ' Stop 2%: the first round's close falls to 97 (-3%) on bar 3, sold at 97.
            Assert.Equal((0.97 * 0.95 - 1) * 100, CDbl(Row(oForm.Experiment, 2, 10)("BT Prof %")), 3)
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FastSearchStopsAtItsLimitAndKeepsTheBestCandidate()
        Dim oForm As FrmStrategyFinder = OpenFinder()
        Try
            oForm.optGA.Checked = True
            WhenShown(Of frmFastSearchSettings)(Sub(oDialog)
                                                    oDialog.txtCandidates.Text = "4"
                                                    oDialog.txtRandomization.Text = "50"
                                                    oDialog.optMaxIter.Checked = True
                                                    oDialog.txtIterations.Text = "12"
                                                    oDialog.txtMinTrades.Text = "1"
                                                    oDialog.txtMaxDeviation.Text = "100000"
                                                    oDialog.cmdOK.PerformClick()
                                                End Sub)
            oForm.cmdEditSettings.PerformClick()
            oForm.cmdRun.PerformClick()

            Dim oStatistics As DataTable = oForm.Experiment.mdtStatistics
            Assert.Equal(12, oStatistics.Rows.Count)
            ' The search ends with the best candidate first: a set of the best back-test gain.
            Dim fBest As Double = CDbl(oStatistics.Compute("MAX([BT PPT])", ""))
            Using oIni As New CIni(oForm.Experiment.Path, "Ini")
                Assert.Equal(fBest, oIni.LoadData("StrategyWizard", "Candidate 0 Function", 0.0) * 100, 3)
                Dim oFirst As DataRow = Row(oForm.Experiment, oIni.LoadData("StrategyWizard", "Candidate 0 Param 0", 0.0), oIni.LoadData("StrategyWizard", "Candidate 0 Param 1", 0.0))
                Assert.Equal(fBest, CDbl(oFirst("BT PPT")), 3)
            End Using
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResultsAreSavedLoadedBackAndCopiedAndAMissingFileIsRefused()
        Dim sSaved As String = msDir & "\Saved.otd"
        Dim sCopy As String = msDir & "\Copied.otd"
        Dim oExperiment As New CExperiment With {.Strategy = STRATEGY, .Optimizer = New COptimizerExhaustive}
        File.Delete(sSaved.Replace("\"c, Path.DirectorySeparatorChar))
        File.Delete(sCopy.Replace("\"c, Path.DirectorySeparatorChar))
        oExperiment.Add(NewParam("StopLossPct", 2, 6, 2))
        oExperiment.Add(NewParam("ProfitTargetPct", 5, 15, 5))
        oExperiment.InitializeDataTables()
        oExperiment.mdtStatistics.Rows.Add(4, 4, 10, "4, 10")
        oExperiment.mdtStatistics.Rows(0)("BT Prof %") = 5.45
        oExperiment.SaveExperiment(True, sSaved)

        Dim oLoaded As New CExperiment With {.Optimizer = New COptimizerExhaustive}
        oLoaded.SetPath(sSaved)
        oLoaded.LoadExperiment()
        Assert.Equal(STRATEGY, oLoaded.Strategy)
        Assert.Equal(2, oLoaded.Count)
        Assert.Equal("Stops\Orders\ProfitTargetPct", oLoaded(1).FullName)
        Assert.Equal(15.0F, oLoaded(1).fMax)
        Assert.Equal(10.0F, oLoaded.mdtStatistics.Rows(0)("Param 1"))

        ' A copy is written; the experiment stays in its own file.
        oLoaded.SaveExperiment(True, sCopy)
        Assert.Equal(sSaved, oLoaded.Path)
        Dim oCopy As New CExperiment
        oCopy.SetPath(sCopy)
        oCopy.LoadExperiment()
        Assert.Equal(5.45, oCopy.mdtStatistics.Rows(0)("BT Prof %"))

        Dim ex As FileNotFoundException = Assert.Throws(Of FileNotFoundException)(Sub() oCopy.SetPath(msDir & "\Missing.otd"))
        Assert.Contains("Missing.otd", ex.Message)
        Assert.Equal(sCopy, oCopy.Path)
    End Sub

    <Fact>
    Public Sub CreateStrategyGivesTheNewStrategyTheRowsValues()
        Dim oForm As frmStrategyFinder = OpenFinder()
        Try
            oForm.cmdRun.PerformClick()
            oForm.tabStrategyFinder.SelectedTab = oForm.tabOutput
            Dim nRow As Integer = oForm.Experiment.mdtStatistics.Rows.IndexOf(Row(oForm.Experiment, 6, 5))
            oForm.tdbStatistics.ClearSelection()
            oForm.tdbStatistics.Rows(nRow).Selected = True
            oForm.cmdCreateStrategy.PerformClick()

            Dim colList As New SortedList
            goVote.GetParameterList(colList)
            Assert.Equal(6.0F, CSng(colList(STRATEGY & " 2")("Orders")("StopLossPct")))
            Assert.Equal(5.0F, CSng(colList(STRATEGY & " 2")("Orders")("ProfitTargetPct")))
        Finally
            oForm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FormSetsUpRunsPausesStopsConfiguresTheGridAndDrawsTheCharts()
        Dim oForm As frmStrategyFinder = OpenFinder()
        Try
            Assert.Equal(STRATEGY, oForm.cmbStrategy.Text)
            Assert.Equal("Daily", oForm.cmbTimeFrame.Text)
            Assert.Equal(2, oForm.lstExperiment.Items.Count)

            ' A range whose start is past its end is refused; the corrected one is kept.
            Dim bRefused As Boolean
            WhenShown(Of frmParamValues)(Sub(oDialog)
                                             oDialog.txtMin.Text = "15"
                                             oDialog.txtMax.Text = "5"
                                             oDialog.cmdOK.PerformClick()
                                             bRefused = (oDialog.DialogResult = DialogResult.None)
                                             oDialog.txtMin.Text = "5"
                                             oDialog.txtMax.Text = "20"
                                             oDialog.cmdOK.PerformClick()
                                         End Sub)
            oForm.lstExperiment.SelectedIndex = 1
            oForm.cmdEditParam.PerformClick()
            Assert.True(bRefused)
            Assert.Equal(20.0F, oForm.Experiment(1).fMax)
            Assert.Equal(12.0, oForm.Experiment.CalculateStrategyPermutations())

            ' Paused after the first set, resumed, stopped after the third; then a whole run.
            Dim nRows As Integer
            Dim fnControl As CExperiment.ProgressEventHandler = Sub(oStatistics, nIteration)
                                                                    nRows += 1
                                                                    If nRows = 1 Then oForm.cmdPause.PerformClick()
                                                                    If nRows = 3 Then oForm.cmdStop.PerformClick()
                                                                End Sub
            AddHandler oForm.Experiment.Progress, fnControl
            oForm.cmdRun.PerformClick()
            Assert.Equal(1, oForm.Experiment.mdtStatistics.Rows.Count)
            Assert.Equal("Resume", oForm.cmdRun.Text)
            oForm.cmdRun.PerformClick()
            Assert.Equal(3, oForm.Experiment.mdtStatistics.Rows.Count)
            Assert.Equal("Run", oForm.cmdRun.Text)
            RemoveHandler oForm.Experiment.Progress, fnControl
            oForm.cmdRun.PerformClick()
            Assert.Equal(12, oForm.Experiment.mdtStatistics.Rows.Count)

            ' The grid shows the columns left checked.
            oForm.tabStrategyFinder.SelectedTab = oForm.tabOutput
            WhenShown(Of frmConfigureGrid)(Sub(oDialog)
                                               oDialog.lstColumns.SetItemChecked(oDialog.lstColumns.Items.IndexOf("BT ROI"), False)
                                               oDialog.cmdOK.PerformClick()
                                           End Sub)
            oForm.cmdConfigureGrid.PerformClick()
            Assert.False(oForm.tdbStatistics.Splits(0).DisplayColumns("BT ROI").Visible)
            Assert.True(oForm.tdbStatistics.Splits(0).DisplayColumns("BT PPT").Visible)

            ' The 2D chart has a point per row; the 3D chart a 3 x 4 grid of the two parameters.
            Assert.Equal(12, oForm.c1cOutput2D.ChartGroups(0).ChartData.SeriesList(0).X.Values.Length)
            Dim afGrid As Array = oForm.c1cOutput3D.ChartGroups(0).ChartData.SetGrid.Values
            Assert.Equal(3, afGrid.GetLength(0))
            Assert.Equal(4, afGrid.GetLength(1))
            Using oBitmap As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(oBitmap)
                oForm.c1cOutput3D.Draw(g, New Rectangle(0, 0, 400, 300))
                Assert.NotEqual(Color.White.ToArgb(), oBitmap.GetPixel(200, 150).ToArgb())
            End Using
            oForm.Experiment(1).fMin = 10
            oForm.Experiment(1).fMax = 10
            oForm.Experiment(1).fIncrement = 0
            oForm.Experiment.SaveExperiment(True)
            oForm.cmdRun.PerformClick()
            Assert.Equal(1, oForm.c1cOutput3D.ChartGroups(0).ChartData.SetGrid.Values.GetLength(1))
        Finally
            oForm.Close()
        End Try
    End Sub

End Class
