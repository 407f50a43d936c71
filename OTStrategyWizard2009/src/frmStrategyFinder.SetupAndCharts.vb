' Sets up the strategy-finder form. Initialize creates the working folder and the helper objects,
' then fills the time-frame, strategy and simulation-method lists. It next builds and loads an
' experiment, and only then restores the saved control state and fills the charts. LoadUI and
' SaveUI read and write the same keys in one "StrategyWizard" INI section, so a key renamed in one
' must be renamed in the other. The chart routines read the experiment's statistics table: "Param
' n" columns hold parameter n's value for each row, and every column whose caption does not start
' with "Param" is offered as an output.
Imports System.Data.OleDb
Imports ObroVia
Imports BradaTia
Partial Friend Class frmStrategyFinder
	Inherits ObroVia.frmBase

    Public WithEvents cmdEditSettings As System.Windows.Forms.Button

#Region "Member variables"
    ''' <summary>
    ''' Wraps the tdbStatistics grid; it is created in InitGrid, and WithEvents lets this class
    ''' handle its events.
    ''' </summary>
    Private WithEvents moGridStatistics As CGrid
#End Region

    Sub Initialize()
        Dim settings As TypeAnalyzeSettings
        goProfile.GetAnalyzeSettings(Nothing, -1, 0, settings)

        ' Dir with the Directory attribute gives a zero-length result when the folder is missing,
        ' so the folder is made once; SetExperimentInfo builds the output path inside it.
        If Len(Dir(AppPath & "\StrategyWizard", FileAttribute.Directory)) = 0 Then
            MkDir(AppPath & "\StrategyWizard")
        End If

        moStrategyMgr = goVote
        ' Both objects are created late-bound by ProgID and cast to their interfaces, so a class
        ' that is not registered fails here at run time.
        moOTWalkforward = CType(CreateObject("OT2009.CCtrlWalkforward"), ObroVia.IOTWalkForward)
        moOTSignalWatch = CType(CreateObject("OT2009.CCtrlSignalWatch"), ObroVia.IOTSignalWatch)

        'Load data/initialize UI
        mtSettings = settings
        c1cOutput2D.ChartGroups(0).ChartData.SeriesList.Clear()
        ' The X rotation is the inverse of the vertical scrollbar: a scrollbar value of 30 gives
        ' an X rotation of 60.
        c1cOutput3D.ChartArea.View.RotationX = 90 - vscZAxis.Value
        c1cOutput3D.ChartArea.View.RotationZ = hscRotate.Value
        Update3DChart()

        ' The lists are filled before NewExperiment because SetExperimentInfo reads the combos'
        ' current text and the optExhaustive choice.
        InitTimeFrames(moStrategyMgr)
        InitStrategies(moStrategyMgr)
        InitPortfolioSimulationMethod()
        NewExperiment()
        moExperiment.LoadExperiment()
        ' SetExperimentInfo runs again after LoadExperiment so the form's current time frame,
        ' strategy, simulation method and output file are written onto the loaded experiment.
        SetExperimentInfo()
        ' The chart combos are built from the loaded experiment's parameters and statistics
        ' columns, so they must follow LoadExperiment.
        Initialize2DChartUI()
        Initialize3DChartUI()

        'Load UI
        InitGrid()
        ' LoadUI restores saved text into combos that are already filled; if it ran earlier, no
        ' saved text could match an item.
        LoadUI()
        UpdateUI()
        TranslateForm()
    End Sub

    Private Sub InitGrid()
        Dim giWidth() As Integer
        Dim oIni As CIni
        Dim i As Integer
        Dim iColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn

        ' The INI store lives on the experiment's path and is disposed once the grid is set up.
        oIni = New CIni(moExperiment.Path, "Ini")

        'Load Statistics
        CGrid.InitGrid(tdbStatistics)
        moGridStatistics = New CGrid(tdbStatistics, CGrid.enuMultiSelect.dbNoMultiSelect, True)
        tdbStatistics.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        tdbStatistics.AllowRowSelect = True
        tdbStatistics.AllowAddNew = False
        tdbStatistics.AllowDelete = False
        tdbStatistics.AllowUpdate = False

        'Set column widths 
        ReDim giWidth(moExperiment.mdtStatistics.Columns.Count - 1)
        For i = 0 To giWidth.Length - 1
            giWidth(i) = 55
        Next

        'Load Data
        mdvStatistics = New DataView(moExperiment.mdtStatistics)
        tdbStatistics.SetDataBinding(mdvStatistics, "", False)
        CGrid.LoadGrid(oIni, tdbStatistics, giWidth)

        'Set column visibility
        For Each iColumn In tdbStatistics.Splits(0).DisplayColumns
            ' Each column's visibility is read from the key "Column_" plus its name, with its
            ' current visibility as the default; a column named "BT PPT" uses "Column_BT PPT".
            iColumn.Visible = oIni.LoadData("StrategyWizard", "Column_" & iColumn.Name, iColumn.Visible)
        Next

        oIni.Dispose()
        tdbStatistics.Refresh()
    End Sub

	Private Sub LoadUI()
		Dim oIni As CIni
		Dim iCompression As Short
		Dim iPeriodicity As enuPeriodicity

        oIni = New CIni(moExperiment.Path, "Ini")

        oIni.RestoreFormPosition(Me, Me.Location, Me.Size)

		' A paused experiment reopens ready to resume: Pause is disabled, Stop is enabled, and the
		' experiment is saved with Paused kept True.
		If moExperiment.Paused Then
			Me.cmdRun.Text = TL("Resume")
			moExperiment.Paused = True
			moExperiment.SaveExperiment(False)
			cmdPause.Enabled = False
			cmdStop.Enabled = True
		End If

		' Assigning saved text selects the matching item; if none matches, SelectedIndex stays -1
		' and the first item is chosen instead, while an empty list leaves nothing selected.
		Me.cmbStrategy.Text = oIni.LoadData("StrategyWizard", "Strategy", "Default")
		If Me.cmbStrategy.Items.Count > 0 AndAlso Me.cmbStrategy.SelectedIndex < 0 Then
			Me.cmbStrategy.SelectedIndex = 0
		End If

        Me.txtOutputFile.Text = oIni.LoadData("StrategyWizard", "OutputFile", "StrategyWizard.txt")
		' The time frame is stored as periodicity (default 2) and compression (default 1) and
		' rebuilt into the description text; SaveUI does the reverse with GetTimeframe.
		iPeriodicity = oIni.LoadData("StrategyWizard", "Periodicity", 2)
		iCompression = oIni.LoadData("StrategyWizard", "Compression", 1)
		Me.cmbTimeFrame.Text = CPeriod.GetDescription(iPeriodicity, iCompression, CPeriod.enuCPeriodDescription.Standard)

		If Me.cmbTimeFrame.Items.Count > 0 AndAlso Me.cmbTimeFrame.SelectedIndex < 0 Then
			Me.cmbTimeFrame.SelectedIndex = 0
		End If
		' Each pair of option buttons is stored as one Boolean: True picks exhaustive search or
		' performance statistics, False picks the other option.
		If oIni.LoadData("StrategyWizard", "Exhaustive", True) Then
			optExhaustive.Checked = True
		Else
			optGA.Checked = True
		End If
		If oIni.LoadData("StrategyWizard", "PerformanceStats", True) Then
			optPerformanceStats.Checked = True
		Else
			optPortfolioSimulation.Checked = True
		End If
		cmbPortfolioSimulation.Text = oIni.LoadData("StrategyWizard", "PortfolioSimulationMethod", cmbPortfolioSimulation.Text)
		If cmbPortfolioSimulation.Items.Count > 0 AndAlso cmbPortfolioSimulation.SelectedIndex < 0 Then
			cmbPortfolioSimulation.SelectedIndex = 0
		End If

        Me.cmbParam1.Text = oIni.LoadData("StrategyWizard", "cmbParam1", Me.cmbParam1.Text)
        Me.cmbOutput.Text = oIni.LoadData("StrategyWizard", "cmbOutput", "BT PPT")
        If Me.cmbOutput.Items.Count > 0 AndAlso Me.cmbOutput.SelectedIndex < 0 Then
            Me.cmbOutput.SelectedIndex = 0
        End If

        ' Load data into ComboBoxes
        Me.cmbShape.Items.Clear()
        Me.cmbShape.Items.AddRange([Enum].GetNames(GetType(C1.Win.C1Chart.SymbolShapeEnum)))
        ' cmbShape holds the enum names in declaration order, and Update2DChart casts this same
        ' index back to the enum, so the index works as the shape value.
        Me.cmbShape.SelectedIndex = oIni.LoadData("StrategyWizard", "ChartShape", 4)
        Me.cmbSize.SelectedIndex = oIni.LoadData("StrategyWizard", "ChartPointSize", 6)
        Me.chkDisplayAvg.Checked = oIni.LoadData("StrategyWizard", "ChartDisplayAvg", False)

        Me.cmb3DParam1.Text = oIni.LoadData("StrategyWizard", "cmb3DParam1", Me.cmb3DParam1.Text)
        Me.cmb3DParam2.Text = oIni.LoadData("StrategyWizard", "cmb3DParam2", Me.cmb3DParam2.Text)
        Me.cmb3DOutput.Text = oIni.LoadData("StrategyWizard", "cmb3DOutput", "BT PPT")
        If Me.cmb3DOutput.Items.Count > 0 AndAlso Me.cmb3DOutput.SelectedIndex < 0 Then
            Me.cmb3DOutput.SelectedIndex = 0
        End If

        ' Load data into ComboBoxes
        Me.cmbStyle.Items.Clear()
        Me.cmbStyle.Items.AddRange([Enum].GetNames(GetType(C1.Win.C1Chart3D.Chart3DTypeEnum)))
        ' Chart style, point size and shape are stored as list positions, not as the values shown.
        Me.cmbStyle.SelectedIndex = oIni.LoadData("StrategyWizard", "ChartStyle", 1)
        lbl3dColor1.BackColor = oIni.LoadData("StrategyWizard", "ZoneColorLow", System.Drawing.Color.Black)
        lbl3dColor2.BackColor = oIni.LoadData("StrategyWizard", "ZoneColorHigh", System.Drawing.Color.White)

		oIni.Dispose()
    End Sub

    Private Sub SaveUI(ByVal sPath As String)
        Dim oIni As CIni
        Dim iCompression As Short
        Dim iPeriodicity As enuPeriodicity

		' The caller passes the path, so the settings may be written somewhere other than the
		' experiment path LoadUI reads from.
		oIni = New CIni(sPath, "Ini")

        oIni.SaveFormPosition(Me)

        oIni.SaveData("StrategyWizard", "Strategy", Me.cmbStrategy.Text)
        oIni.SaveData("StrategyWizard", "OutputFile", Me.txtOutputFile.Text)
		' The description text is parsed back into periodicity and compression so the stored pair
		' matches what LoadUI expects.
		CPeriod.GetTimeframe(Me.cmbTimeFrame.Text, CPeriod.enuCPeriodDescription.Standard, iPeriodicity, iCompression)
        oIni.SaveData("StrategyWizard", "Periodicity", CInt(iPeriodicity))
		oIni.SaveData("StrategyWizard", "Compression", CInt(iCompression))
		oIni.SaveData("StrategyWizard", "Exhaustive", Me.optExhaustive.Checked)
		oIni.SaveData("StrategyWizard", "PerformanceStats", Me.optPerformanceStats.Checked)
		oIni.SaveData("StrategyWizard", "PortfolioSimulationMethod", Me.cmbPortfolioSimulation.Text)
        CGrid.SaveGrid(oIni, tdbStatistics)

        oIni.SaveData("StrategyWizard", "cmbParam1", Me.cmbParam1.Text)
        oIni.SaveData("StrategyWizard", "cmbOutput", Me.cmbOutput.Text)
        oIni.SaveData("StrategyWizard", "ChartShape", Me.cmbShape.SelectedIndex)
        oIni.SaveData("StrategyWizard", "ChartPointSize", Me.cmbSize.SelectedIndex)
        oIni.SaveData("StrategyWizard", "ChartDisplayAvg", Me.chkDisplayAvg.Checked)

        oIni.SaveData("StrategyWizard", "cmb3DParam1", Me.cmb3DParam1.Text)
        oIni.SaveData("StrategyWizard", "cmb3DParam2", Me.cmb3DParam2.Text)
        oIni.SaveData("StrategyWizard", "cmb3DOutput", Me.cmb3DOutput.Text)
        oIni.SaveData("StrategyWizard", "ChartStyle", Me.cmbStyle.SelectedIndex)
        oIni.SaveData("StrategyWizard", "ZoneColorLow", lbl3dColor1.BackColor)
        oIni.SaveData("StrategyWizard", "ZoneColorHigh", lbl3dColor2.BackColor)

        oIni.Dispose()
    End Sub

    Private Sub NewExperiment()
		' Any previous experiment is replaced; the optimizer is exhaustive when optExhaustive is
		' checked and fast search otherwise, which is also the case when optGA is chosen.
		moExperiment = New CExperiment
		moExperiment.InitializeDataTables()
		If optExhaustive.Checked Then
			' Exhaustive
			moExperiment.Optimizer = New COptimizerExhaustive
		Else
			' Fast Search
            moExperiment.Optimizer = New COptimizerFastSearch
		End If
        SetExperimentInfo()
    End Sub

	Private Sub SetExperimentInfo()
		Dim iCompression As Short
		Dim iPeriodicity As enuPeriodicity

        CPeriod.GetTimeframe(cmbTimeFrame.Text, CPeriod.enuCPeriodDescription.Standard, iPeriodicity, iCompression)
		moExperiment.Periodicity = iPeriodicity
		moExperiment.Compression = iCompression
		moExperiment.Strategy = Me.cmbStrategy.Text
		' With performance statistics selected, the simulation method is left empty; otherwise the
		' chosen portfolio method name is used.
		moExperiment.SimulationMethod = TIIf(optPerformanceStats.Checked, "", cmbPortfolioSimulation.Text)
        ' An output name without an extension gets ".txt": "results" becomes "results.txt", while
        ' "out.csv" stays as it is. The text box is updated too, so SaveUI stores the completed
        ' name.
        If System.IO.Path.GetExtension(Me.txtOutputFile.Text.Trim).Length = 0 Then
            Me.txtOutputFile.Text = Me.txtOutputFile.Text.Trim & ".txt"
        End If
        moExperiment.CSVOutputPath = AppPath() & "\StrategyWizard\" & Me.txtOutputFile.Text.Trim
		moExperiment.AppendToFile = Me.chkAppendToFile.Checked
	End Sub

	''' <summary>
	''' The setter only swaps the reference; the combos and grid still reflect the previous
	''' experiment until they are rebuilt.
	''' </summary>
	Public Property Experiment() As CExperiment
		Get
			Return Me.moExperiment
		End Get
		Set(ByVal Value As CExperiment)
			moExperiment = Value
		End Set
	End Property

	Sub InitStrategies(ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager)
		Dim asStrategies() As String
		Dim i As Integer

		oStrategyMgr.GetStrategyNames(asStrategies)
		Me.cmbStrategy.Items.Clear()
		For i = 0 To asStrategies.Length - 1
			Me.cmbStrategy.Items.Add(asStrategies(i))
		Next
        ' Adding parameters is allowed only when at least one strategy is listed.
        Me.cmdAddParam.Enabled = (Me.cmbStrategy.Items.Count > 0)
	End Sub
	Sub InitTimeFrames(ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager)
		Dim anPeriodicities() As enuPeriodicity
		Dim aiCompressions() As Short
		Dim i As Integer
		Dim oPeriod As CPeriod

		' PCArrays returns parallel arrays, so index i in both gives one time frame; only periods
		' flagged Analyze are listed.
		oStrategyMgr.PCArrays(anPeriodicities, aiCompressions)
		Me.cmbTimeFrame.Items.Clear()
		For i = 0 To anPeriodicities.Length - 1
			oPeriod = oStrategyMgr.Period(anPeriodicities(i), aiCompressions(i))
			If oPeriod.Analyze Then
				Me.cmbTimeFrame.Items.Add(CPeriod.GetDescription(anPeriodicities(i), aiCompressions(i)))
			End If
		Next
	End Sub

	Sub InitPortfolioSimulationMethod()
        Dim oEquity As New RalviVio.CEquity
        Dim oSimMethod As CSimulationMethodBase
        Dim oTable As DataTable
        Dim oIni As CIni

        ' The equity parameters come from the profile database, not from the experiment's INI
        ' store, and only enabled simulation methods are offered by name.
        oIni = New CIni(goProfile.ProfileDatabase, "INI")

		Me.cmbPortfolioSimulation.Items.Clear()
        oEquity.LoadEquityParameters(oIni, "EquityParameters", oTable)
        For Each oSimMethod In oEquity.SimulationMethods
            If oSimMethod.Enabled Then
                Me.cmbPortfolioSimulation.Items.Add(oSimMethod.Name)
            End If
        Next
        oIni.Dispose()
	End Sub

#Region "UI Charts"
    Private Sub Initialize2DChartUI()
        Dim oParam As CParam
        Dim i As Integer
        Dim oColumn As DataColumn

        'Parameter 1
        Me.cmbParam1.Items.Clear()
        ' Parameters are listed in experiment order, so a list index n matches the "Param n"
        ' column that Update2DChart reads.
        For i = 0 To moExperiment.Count - 1
            oParam = moExperiment(i)
            Me.cmbParam1.Items.Add(oParam.FullName)
        Next
        If Me.cmbParam1.Items.Count > 0 Then
            Me.cmbParam1.SelectedIndex = 0
        End If

        'Output 1
        Me.cmbOutput.Items.Clear()
        For Each oColumn In moExperiment.mdtStatistics.Columns
            If Not oColumn.Caption.StartsWith("Param") Then
                Me.cmbOutput.Items.Add(oColumn.Caption)
            End If
        Next
    End Sub

    Private Sub Update2DChart()
        Dim i As Integer
        Dim afX() As Single = {}
        Dim afY() As Single = {}
        Dim afXAvg() As Single
        Dim afYAvg() As Single
        Dim series As C1.Win.C1Chart.ChartDataSeries
        Dim series1 As C1.Win.C1Chart.ChartDataSeries
        Dim oParam As New CParam

        ' Initialize the series list.
        Me.c1cOutput2D.ChartGroups(0).ChartData.SeriesList.Clear()
        Me.c1cOutput2D.Footer.Visible = True
        Me.c1cOutput2D.Footer.Text = " "

        'Validiate User's Input
        If Me.cmbParam1.SelectedIndex < 0 Then
            If Me.cmbParam1.Items.Count > 0 Then
                Me.cmbParam1.SelectedIndex = 0
            End If
        End If
        If Me.cmbOutput.SelectedIndex < 0 Then
            If Me.cmbOutput.Items.Count > 0 Then
                Me.cmbOutput.Text = "BT PPT"
            End If
        End If
        If Me.cmbSize.Text = "" Then
            Me.cmbSize.Text = "4"
        End If

        ' oParam stays a blank CParam unless the selected index points at a real parameter, so the
        ' axis setup below always has an object to read.
        If Me.cmbParam1.SelectedIndex >= 0 AndAlso Me.cmbParam1.SelectedIndex < moExperiment.Count Then
            oParam = moExperiment(Me.cmbParam1.SelectedIndex)
        End If

        'Preset the Chart
        Me.c1cOutput2D.ChartArea.AxisX.AutoMax = False
        Me.c1cOutput2D.ChartArea.AxisX.AutoMin = False
        ' The X axis is padded by half an increment on each side so edge points do not sit on the
        ' border: min 10, max 50 and increment 5 give an axis from 7.5 to 52.5.
        Me.c1cOutput2D.ChartArea.AxisX.Min = oParam.fMin - oParam.fIncrement / 2.0!
        Me.c1cOutput2D.ChartArea.AxisX.Max = oParam.fMax + oParam.fIncrement / 2.0!
        Me.c1cOutput2D.ChartArea.AxisX.Text = oParam.ShortName
        Me.c1cOutput2D.ChartArea.AxisY.Text = Me.cmbOutput.Text
        Me.c1cOutput2D.ChartGroups(0).ChartData.SeriesList.Clear()

        series1 = Me.c1cOutput2D.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
        series1.SymbolStyle.Color = Color.Black
        series1.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.None
        series1.SymbolStyle.Shape = CType(Me.cmbShape.SelectedIndex, C1.Win.C1Chart.SymbolShapeEnum)
        series1.SymbolStyle.Size = CInt(Me.cmbSize.Text)

        If Not moExperiment Is Nothing Then
            If Not moExperiment.mdtStatistics Is Nothing Then

                If Me.cmbParam1.SelectedIndex >= 0 AndAlso Me.cmbParam1.SelectedIndex < moExperiment.Count Then
                    If Me.cmbOutput.SelectedIndex >= 0 Then
                        ' Data is read only when the selected index has a matching "Param n"
                        ' column; otherwise the empty arrays are copied and the series stays
                        ' empty.
                        If moExperiment.mdtStatistics.Columns.Contains("Param " & CStr(Me.cmbParam1.SelectedIndex)) = True Then

                            ReDim afX(moExperiment.mdtStatistics.Rows.Count - 1)
                            ReDim afY(moExperiment.mdtStatistics.Rows.Count - 1)
                            For i = 0 To moExperiment.mdtStatistics.Rows.Count - 1
                                afX(i) = CSng(moExperiment.mdtStatistics.Rows(i)("Param " & CStr(Me.cmbParam1.SelectedIndex)))
                                ' Rows whose output is DBNull keep the array default of 0, so they
                                ' plot at Y = 0.
                                If Not moExperiment.mdtStatistics.Rows(i)(Me.cmbOutput.Text) Is DBNull.Value Then
                                    afY(i) = CSng(moExperiment.mdtStatistics.Rows(i)(Me.cmbOutput.Text))
                                End If
                            Next

                        End If
                    End If
                End If

            End If
        End If

        series1.X.CopyDataIn(afX)
        series1.Y.CopyDataIn(afY)

        ' The average series is drawn as a solid line with symbols 4 points larger than the
        ' scatter points.
        If chkDisplayAvg.Checked = True Then
            series = Me.c1cOutput2D.ChartGroups(0).ChartData.SeriesList.AddNewSeries()
            series.SymbolStyle.Color = Color.Blue
            series.LineStyle.Color = Color.Maroon
            series.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            series.SymbolStyle.Shape = CType(6, C1.Win.C1Chart.SymbolShapeEnum)
            series.SymbolStyle.Size = CInt(Me.cmbSize.Text) + 4

            'Calculate the average - sorting the X values
            Calculate2DAvg(afX, afY, afXAvg, afYAvg)

            series.X.CopyDataIn(afXAvg)
            series.Y.CopyDataIn(afYAvg)
        End If

    End Sub

    ''' <summary>
    ''' Groups points by exact X value and averages Y per group. SortedList keeps the keys in
    ''' ascending order, so the result is sorted by X. For example, X {1,2,1} with Y {4,6,8} gives X
    ''' {1,2} and Y {6,6}. Empty input gives zero-length arrays.
    ''' </summary>
    Private Sub Calculate2DAvg(ByVal afX() As Single, ByVal afY() As Single, ByRef afXAvg() As Single, ByRef afYAvg() As Single)
        Dim i As Integer
        Dim colYSumByX As New System.Collections.Generic.SortedList(Of Single, Single)
        Dim colCountByX As New System.Collections.Generic.SortedList(Of Single, Integer)

        For i = 0 To afX.Length - 1
            ' The first time an X value appears it starts its sum and count; later points with the
            ' same X add to both.
            If colYSumByX.ContainsKey(afX(i)) = False Then
                colYSumByX.Add(afX(i), afY(i))
                colCountByX.Add(afX(i), 1)
            Else
                colYSumByX(afX(i)) = colYSumByX(afX(i)) + afY(i)
                colCountByX(afX(i)) = colCountByX(afX(i)) + 1
            End If
        Next

        ReDim afXAvg(colYSumByX.Count - 1)
        ReDim afYAvg(colYSumByX.Count - 1)
        For i = 0 To colYSumByX.Count - 1
            afXAvg(i) = colYSumByX.Keys(i)
            ' Each average is the group's Y sum divided by its point count, both looked up by the
            ' same key.
            afYAvg(i) = colYSumByX(afXAvg(i)) / colCountByX(afXAvg(i))
        Next
    End Sub

    Private Sub Initialize3DChartUI()
        Dim oParam As CParam
        Dim i As Integer
        Dim oColumn As DataColumn

        'Parameter 1
        Me.cmb3DParam1.Items.Clear()
        Me.cmb3DParam2.Items.Clear()
        For i = 0 To moExperiment.Count - 1
            oParam = moExperiment(i)
            Me.cmb3DParam1.Items.Add(oParam.FullName)
            Me.cmb3DParam2.Items.Add(oParam.FullName)
        Next

        If Me.cmb3DParam1.Items.Count >= 1 Then
            Me.cmb3DParam1.SelectedIndex = 0
        End If
        ' The second parameter defaults to the second entry so the two 3D axes differ; with only
        ' one parameter, both combos select it.
        If Me.cmb3DParam2.Items.Count >= 2 Then
            Me.cmb3DParam2.SelectedIndex = 1
        ElseIf Me.cmb3DParam2.Items.Count >= 1 Then
            Me.cmb3DParam2.SelectedIndex = 0
        End If

        'Output 1
        Me.cmb3DOutput.Items.Clear()

        ' As in the 2D chart, every column whose caption does not start with "Param" is offered as
        ' an output.
        For Each oColumn In moExperiment.mdtStatistics.Columns
            If Not oColumn.Caption.StartsWith("Param") Then
                Me.cmb3DOutput.Items.Add(oColumn.Caption)
            End If
        Next
    End Sub

#End Region

End Class
