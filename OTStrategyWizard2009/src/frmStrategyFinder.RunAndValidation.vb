' Runs a parameter-search experiment from this form and draws its results as a 3D surface.
' Update3DChart reads two parameter columns and one output column from moExperiment.mdtStatistics.
' Set3DChartDefaults then styles the axes and a 40-level colour ramp, and Calculate3DAvg places
' the rows on a grid and averages rows that share a point. Run saves the UI, reloads the
' experiment, locks the editing controls and calls Execute, with the Progress and StatusBarUpdate
' handlers attached only for that call. EnableControls unlocks the controls afterwards, as far as
' Paused allows. Each event handler sends exceptions through a FilterNativeException filter to
' LogError.
Imports ObroVia
Imports C1.Win.C1TrueDBGrid
Imports System.Collections.Generic
Imports C1.Win.C1Chart

Imports C1.Win.C1Chart3D
Imports RalviVio
Imports BradaTia
Imports System.ComponentModel

Partial Friend Class frmStrategyFinder
    Inherits frmBase

#Region " 3D Chart "

    ''' <summary>
    ''' Rebuilds the 3D surface from the statistics table, using the two parameters and the output
    ''' picked in the three combo boxes. Each combo index is both the parameter's index in
    ''' moExperiment and the suffix of its "Param n" column.
    ''' </summary>
    Private Sub Update3DChart()
        Dim oParam1 As New CParam
        Dim oParam2 As New CParam
        Dim afX(-1) As Single
        Dim afY(-1) As Single
        Dim afZ(-1) As Single
        Dim afZAvg(,) As Single

        ' An empty selection falls back to the first entry. The output combo is instead given the
        ' text "FT PPT", so its selection depends on that text being one of its items.
        If cmb3DParam1.SelectedIndex < 0 AndAlso cmb3DParam1.Items.Count > 0 Then cmb3DParam1.SelectedIndex = 0
        If cmb3DParam2.SelectedIndex < 0 AndAlso cmb3DParam2.Items.Count > 0 Then cmb3DParam2.SelectedIndex = 0
        If cmb3DOutput.SelectedIndex < 0 AndAlso cmb3DOutput.Items.Count > 0 Then cmb3DOutput.Text = "FT PPT"

        ' Set Defaults
        If cmb3DParam1.SelectedIndex >= 0 AndAlso cmb3DParam1.SelectedIndex < moExperiment.Count AndAlso _
            cmb3DParam2.SelectedIndex >= 0 AndAlso cmb3DParam2.SelectedIndex < moExperiment.Count AndAlso _
            cmb3DOutput.SelectedIndex >= 0 Then
            ' When any selection is out of range, the freshly constructed CParam objects are
            ' passed on unchanged to the defaults and the grid.
            oParam1 = moExperiment.Item(cmb3DParam1.SelectedIndex)
            oParam2 = moExperiment.Item(cmb3DParam2.SelectedIndex)
        End If
        ' Called before the data check, so the style and axes are reset even when there are no
        ' rows to plot.
        Set3DChartDefaults(oParam1, oParam2)

        If moExperiment IsNot Nothing AndAlso moExperiment.mdtStatistics IsNot Nothing AndAlso cmb3DParam1.SelectedIndex >= 0 AndAlso cmb3DParam1.SelectedIndex < moExperiment.Count AndAlso _
            cmb3DParam2.SelectedIndex >= 0 AndAlso cmb3DParam2.SelectedIndex < moExperiment.Count AndAlso _
            cmb3DOutput.SelectedIndex >= 0 AndAlso moExperiment.mdtStatistics.Columns.Contains("Param " & cmb3DParam1.SelectedIndex.ToString) AndAlso _
            moExperiment.mdtStatistics.Columns.Contains("Param " & cmb3DParam2.SelectedIndex.ToString) Then

            ' The arrays hold one entry per statistics row. They stay empty when any column check
            ' fails, and then Calculate3DAvg produces a grid made only of hole cells.
            ReDim afX(moExperiment.mdtStatistics.Rows.Count - 1)
            ReDim afY(moExperiment.mdtStatistics.Rows.Count - 1)
            ReDim afZ(moExperiment.mdtStatistics.Rows.Count - 1)
            For nRow As Integer = 0 To moExperiment.mdtStatistics.Rows.Count - 1
                afX(nRow) = CSng(moExperiment.mdtStatistics.Rows(nRow).Item("Param " & cmb3DParam1.SelectedIndex.ToString))
                afY(nRow) = CSng(moExperiment.mdtStatistics.Rows(nRow).Item("Param " & cmb3DParam2.SelectedIndex.ToString))
                ' A DBNull output leaves afZ at its ReDim value of 0, so that row still counts as
                ' a zero in the average for its grid point.
                If moExperiment.mdtStatistics.Rows(nRow).Item(cmb3DOutput.Text) IsNot DBNull.Value Then
                    afZ(nRow) = CSng(moExperiment.mdtStatistics.Rows(nRow).Item(cmb3DOutput.Text))
                End If
            Next
        End If

        ' Update the chart, and return the averaged results
        If Calculate3DAvg(oParam1, oParam2, afX, afY, afZ, afZAvg) Then
            ' A successful grid hides the warning header and clears the chart text.
            c1cOutput3D.Header.Visible = False
            c1cOutput3D.Text = ""
        Else
            ' When the grid is too large, each axis shrinks to one increment above its minimum and
            ' the data grid is emptied, so only the warning header is shown.
            c1cOutput3D.ChartArea.AxisX.Max = c1cOutput3D.ChartArea.AxisX.Min + oParam1.fIncrement

            c1cOutput3D.ChartArea.AxisY.Max = c1cOutput3D.ChartArea.AxisY.Min + oParam2.fIncrement

            ReDim afZAvg(-1, -1)
            c1cOutput3D.Header.Visible = True
            c1cOutput3D.Header.Text = "Chart limitation reached. Points cannot be displayed"
        End If

        ' Fill in the datasetgrid
        Dim oDSG As New Chart3DDataSetGrid(oParam1.fMin, oParam2.fMin, oParam1.fIncrement, oParam2.fIncrement, afZAvg)
        oDSG.Hole = -123456
        ' The grid's origin and step come from the parameters' fMin and fIncrement, so cell (i, j)
        ' is drawn at fMin1 + i*inc1, fMin2 + j*inc2.
        c1cOutput3D.ChartGroups(0).ChartData.SetGrid = oDSG

    End Sub

    ''' <summary>
    ''' Sets the chart type from cmbStyle's index, a contour-zoned surface, and axis ranges and
    ''' titles taken from the two parameters.
    ''' </summary>
    Private Sub Set3DChartDefaults(ByVal oParam1 As CParam, ByVal oParam2 As CParam)
        c1cOutput3D.Footer.Visible = True
        c1cOutput3D.Footer.Text = " " & vbNewLine & " "

        ' set initial chart style
        c1cOutput3D.ChartGroups(0).ChartType = CType(cmbStyle.SelectedIndex, Chart3DTypeEnum)
        ' Contours are switched off and zoning is switched on, so the surface is coloured in bands
        ' by the 40 level fills set below, without contour lines drawn on it.
        c1cOutput3D.ChartGroups(0).Contour.IsContoured = False
        c1cOutput3D.ChartGroups(0).Contour.IsZoned = True
        c1cOutput3D.ChartGroups(0).Elevation.MeshTopColor = Color.FromArgb(64, 20, 20, 20)
        c1cOutput3D.ChartGroups(0).Elevation.MeshBottomColor = Color.FromArgb(64, 20, 20, 20)
        c1cOutput3D.ChartArea.View.TextRotation = TextRotationEnum.AutomaticText

        ' set surface and contour properties
        c1cOutput3D.ChartGroups(0).Surface.ColumnMeshFilter = 0
        c1cOutput3D.ChartGroups(0).Surface.RowMeshFilter = 0
        c1cOutput3D.ChartGroups(0).Contour.ZoneMethod = ZoneMethodEnum.Contours
        ' The colour loop below runs over NumLevels but blends with a fixed 40, so the two numbers
        ' have to change together.
        c1cOutput3D.ChartGroups(0).Contour.NumLevels = 40

        ' set the colors
        For i As Integer = 0 To c1cOutput3D.ChartGroups(0).Contour.NumLevels - 1
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.LineStyle.Color = Color.Black
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.LineStyle.Pattern = LinePatternEnum.Solid
            ' Blends linearly from lbl3dColor1 toward lbl3dColor2. For example, with red values 0
            ' and 200, level 20 gets 0.5*0 + 0.5*200 = 100. Level 39 gets 195, so the last level
            ' stops just short of the second colour.
            Dim c As Color = Color.FromArgb(255, CByte((40 - i) / 40.0 * lbl3dColor1.BackColor.R + i / 40.0 * lbl3dColor2.BackColor.R), CByte((40 - i) / 40.0 * lbl3dColor1.BackColor.G + i / 40.0 * lbl3dColor2.BackColor.G), CByte((40 - i) / 40.0 * lbl3dColor1.BackColor.B + i / 40.0 * lbl3dColor2.BackColor.B))
            c1cOutput3D.ChartGroups(0).Contour.Levels(i).Style.FillColor = c
        Next

        ' set 3D axes properties
        c1cOutput3D.ChartArea.AxisX.AutoMax = False
        c1cOutput3D.ChartArea.AxisX.AutoMin = False
        ' Half an increment of padding puts the grid points at cell centres. For example, fMin 10,
        ' fMax 50 and increment 10 give an axis from 5 to 55.
        c1cOutput3D.ChartArea.AxisX.Min = oParam1.fMin - oParam1.fIncrement / 2
        c1cOutput3D.ChartArea.AxisX.Max = oParam1.fMax + oParam1.fIncrement / 2
        c1cOutput3D.ChartArea.AxisX.Text = oParam1.ShortName
        c1cOutput3D.ChartArea.AxisX.AnnoRotated = False
        c1cOutput3D.ChartArea.AxisY.AutoMax = False
        c1cOutput3D.ChartArea.AxisY.AutoMin = False
        c1cOutput3D.ChartArea.AxisY.Min = oParam2.fMin - oParam2.fIncrement / 2
        c1cOutput3D.ChartArea.AxisY.Max = oParam2.fMax + oParam2.fIncrement / 2
        c1cOutput3D.ChartArea.AxisY.Text = oParam2.ShortName
        c1cOutput3D.ChartArea.AxisY.AnnoRotated = False
        c1cOutput3D.ChartArea.AxisZ.Text = cmb3DOutput.Text
        c1cOutput3D.ChartArea.AxisZ.AnnoRotated = True

    End Sub

    ''' <summary>
    ''' Groups rows by their (X, Y) pair, averages Z within each group, and writes the averages into
    ''' afZAvg. Cells with no rows keep HOLEVALUE. Returns False, leaving afZAvg unassigned, when
    ''' the grid would exceed 1000 cells.
    ''' </summary>
    Private Function Calculate3DAvg(ByVal oParam1 As CParam, ByVal oParam2 As CParam, ByVal afX() As Single, ByVal afY() As Single, ByVal afZ() As Single, ByRef afZAvg(,) As Single) As Boolean
        Dim tXY As New SortedList(Of String, PointF)
        Dim colSumZ As New SortedList(Of String, Single)
        Dim colCountZ As New SortedList(Of String, Integer)
        Dim sKey As String
        Dim nRow As Integer
        Dim nCol As Integer
        Dim fWidth As Double

        ' Sum the values, and keep a running count for each value.
        For i As Integer = 0 To afX.Length - 1
            ' The key is built from the string forms of X and Y, so rows whose values print the
            ' same are merged. tXY keeps the numeric point for each key.
            sKey = afX(i).ToString & "_" & afY(i).ToString
            If colSumZ.ContainsKey(sKey) = False Then
                colSumZ.Add(sKey, afZ(i))
                colCountZ.Add(sKey, 1)
                tXY.Add(sKey, New PointF(afX(i), afY(i)))
            Else
                colSumZ(sKey) = colSumZ(sKey) + afZ(i)
                colCountZ(sKey) = colCountZ(sKey) + 1
            End If
        Next

        ' Calculate the width of the grid.
        If oParam1.fIncrement <> 0 AndAlso 1 + ((oParam1.fMax - oParam1.fMin) / oParam1.fIncrement) < Integer.MaxValue Then
            ' Gives the number of grid steps along parameter 1. For example, (50 - 10) / 10 = 4
            ' gives 5 rows. A zero increment, or a quotient too large for Integer, gives a single
            ' row.
            nRow = 1 + CInt((oParam1.fMax - oParam1.fMin) / oParam1.fIncrement)
        Else
            nRow = 1
        End If

        ' Calculate the height of the grid.
        If oParam2.fIncrement <> 0 AndAlso 1 + ((oParam2.fMax - oParam2.fMin) / oParam2.fIncrement) < Integer.MaxValue Then
            nCol = 1 + CInt((oParam2.fMax - oParam2.fMin) / oParam2.fIncrement)
        Else
            nCol = 1
        End If

        ' Don't allow overly large grids, to avoid crashes.
        fWidth = 1.0 * nRow * nCol
        ' For example, a 40 by 30 grid is 1200 cells and is refused. The product is taken in
        ' Double so that a large pair cannot overflow Integer.
        If fWidth > 1000 Then Return False

        ' Every cell starts as HOLEVALUE, so parameter combinations that have no rows remain
        ' marked as holes.
        ReDim afZAvg(nRow - 1, nCol - 1)
        For x As Integer = 0 To nRow - 1
            For y As Integer = 0 To nCol - 1
                afZAvg(x, y) = HOLEVALUE
            Next
        Next

        Dim xy As PointF
        For Each sKey In colSumZ.Keys
            xy = tXY(sKey)
            If oParam1.fIncrement <> 0 Then
                ' CInt rounds to the nearest index. For example, x = 30 with min 10 and increment
                ' 10 lands in row 2, and 34 also rounds to row 2.
                nRow = CInt((xy.X - oParam1.fMin) / oParam1.fIncrement)
            Else
                nRow = 0
            End If
            If oParam2.fIncrement <> 0 Then
                nCol = CInt((xy.Y - oParam2.fMin) / oParam2.fIncrement)
            Else
                nCol = 0
            End If
            ' Points that fall outside the grid, for example values below fMin, are dropped
            ' instead of written out of bounds.
            If nRow >= 0 AndAlso nCol >= 0 AndAlso nRow <= afZAvg.GetUpperBound(0) AndAlso nCol <= afZAvg.GetUpperBound(1) Then
                afZAvg(nRow, nCol) = colSumZ(sKey) / colCountZ(sKey)
            End If
        Next

        Return True ' everything is fine.

    End Function

#End Region

    ''' <summary>
    ''' Refreshes every results view: the experiment list, both charts and the statistics grid.
    ''' </summary>
    Private Sub UpdateUI()
        DisplayExperiment()
        Update2DChart()
        Update3DChart()
        tdbStatistics.Refresh()

    End Sub

    ''' <summary>
    ''' Starts a new run, or resumes a paused one. It returns once Execute has returned and the
    ''' controls have been restored.
    ''' </summary>
    Public Sub Run()
        ' The current UI settings are written to the experiment path before the experiment is
        ' reloaded from that path.
        SaveUI(moExperiment.Path)
        moExperiment.LoadExperiment()
        SetExperimentInfo()

        ' Only a run that is not paused resets the data tables and saves. A paused experiment
        ' keeps its existing tables when it continues.
        If moExperiment.Paused = False Then
            moExperiment.InitializeDataTables()
            moExperiment.SaveExperiment(True)
        End If

        InitGrid()
        Initialize2DChartUI()
        Initialize3DChartUI()

        ' Resets the caption that cmdPause_Click changed to "Resume".
        cmdRun.Text = TL("Run")
        cmdRun.Enabled = False
        cmdStop.Enabled = True
        cmdPause.Enabled = True
        fraExperiment.Enabled = False
        fraSearch.Enabled = False
        fraOutputStatistics.Enabled = False
        txtOutputFile.Enabled = False
        chkAppendToFile.Enabled = False
        cmdLoad.Enabled = False
        cmdSaveAs.Enabled = False
        cmdCreateStrategy.Enabled = False

        ' Clears any earlier stop request, since cmdStop_Click sets Stopped to True.
        moExperiment.Stopped = False

        ' Calculate the permutations.
        moExperiment.Permutations = moExperiment.CalculateStrategyPermutations()

        ' Panel 0 shows the main status and panel 1 is cleared here. EnableControls later writes
        ' the final message and the permutation count into these panels.
        sbMainStatus.Panels(0).Text = TL("Running Strategy Wizard.")
        sbMainStatus.Panels(1).Text = TL("")

        ' The Finally block runs whether Execute returns or throws. It detaches both handlers, so
        ' a later Run does not add them a second time, and it restores the controls.
        Try
            AddHandler moExperiment.Progress, AddressOf Experiment_Progress
            AddHandler moExperiment.StatusBarUpdate, AddressOf Experiment_StatusBarUpdate
            moExperiment.Execute(moStrategyMgr, moOTWalkforward, moOTSignalWatch, goProfile.Name, mtSettings, enuTradeTypes.futures_trades)
        Finally
            RemoveHandler moExperiment.Progress, AddressOf Experiment_Progress
            RemoveHandler moExperiment.StatusBarUpdate, AddressOf Experiment_StatusBarUpdate
            ' The "Done." message is replaced inside EnableControls when the experiment ended
            ' paused.
            EnableControls("Done.")
        End Try
    End Sub

    ''' <summary>
    ''' Unlocks the form after a run. While Paused is True, Stop stays enabled and the experiment,
    ''' search and output settings stay locked, so the setup cannot change between pause and resume.
    ''' </summary>
    Private Sub EnableControls(ByVal sStatusMsg As String)
        ' Setup controls if experiment quits normally.
        cmdRun.Enabled = True
        cmdStop.Enabled = moExperiment.Paused
        cmdPause.Enabled = False
        fraExperiment.Enabled = Not moExperiment.Paused
        fraSearch.Enabled = Not moExperiment.Paused
        fraOutputStatistics.Enabled = Not moExperiment.Paused
        txtOutputFile.Enabled = Not moExperiment.Paused
        chkAppendToFile.Enabled = Not moExperiment.Paused
        cmdLoad.Enabled = True
        cmdSaveAs.Enabled = True
        cmdCreateStrategy.Enabled = True

        ' The status bar is only updated while it is still hosted on a form.
        If sbMainStatus.FindForm IsNot Nothing Then
            ' Reset the statusbar; otherwise it continues to display
            ' status messages even though the experiment has been put in pause mode.
            If moExperiment.Paused = True Then
                sStatusMsg = "Experiment is paused."
            End If

            sbMainStatus.Panels(0).Text = TL(sStatusMsg)
            sbMainStatus.Panels(1).Text = TL("")

            ' A permutation count of zero leaves panel 2 unchanged.
            If moExperiment.CalculateStrategyPermutations() > 0 Then
                sbMainStatus.Panels(2).Text = TL("Strategy Permutations: " & moExperiment.CalculateStrategyPermutations())
            End If
        End If
    End Sub

    ''' <summary>
    ''' The title shows the experiment path once an experiment exists.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        If moExperiment Is Nothing Then
            Me.Text = "Strategy Wizard"
        Else
            Me.Text = "Strategy Wizard" & ": " & moExperiment.Path
        End If
    End Sub

    ''' <summary>
    ''' Checks that every experiment parameter exists under the selected strategy in the strategy
    ''' manager's nested parameter list. It stops at the first missing parameter and shows its name.
    ''' </summary>
    Private Function ValidateParameters() As Boolean
        Dim lstParamList As New SortedList
        moStrategyMgr.GetParameterList(lstParamList)
        For nIndex As Integer = 0 To moExperiment.Count - 1
            Dim oParam As CParam = moExperiment(nIndex)
            ' Overwrites the first path element of each CParam with the chosen strategy name, so
            ' parameters are matched against that strategy.
            oParam.asParam(0) = cmbStrategy.Text
            If ParamExists(lstParamList, oParam.asParam, 0) = False Then
                MsgBox("The parameter '" & _
                       oParam.ShortName & _
                       "' does not exist in the '" & _
                       cmbStrategy.Text & _
                       "' strategy.", _
                       MsgBoxStyle.Exclamation, _
                       "Invalid parameter")
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Walks asParam one level per call through nested SortedLists. For example, for {"S","A","B"},
    ''' "S" must be a key of colList, "A" a key of colList("S"), and "B" a key of the list below
    ''' that.
    ''' </summary>
    Private Shared Function ParamExists(ByVal colList As SortedList, ByVal asParam() As String, ByVal nIndex As Integer) As Boolean
        If colList.Contains(asParam(nIndex)) = False Then Return False
        ' The last element only has to exist as a key. Its value is never cast to SortedList.
        If nIndex >= asParam.Length - 1 Then Return True
        Return ParamExists(CType(colList(asParam(nIndex)), SortedList), asParam, nIndex + 1)
    End Function

    ''' <summary>
    ''' Checks the form's inputs in a fixed order and returns False at the first failure. A message
    ''' is shown only when bSilent is False.
    ''' </summary>
    Private Function ValidateUI(ByVal bSilent As Boolean) As Boolean
        If cmbStrategy.SelectedIndex < 0 Then
            If bSilent = False Then
                MsgBox("No strategy selected!", MsgBoxStyle.Exclamation, "Invalid strategy")
            End If
            Return False
        End If

        If optPortfolioSimulation.Checked = True AndAlso cmbPortfolioSimulation.SelectedIndex < 0 Then
            If bSilent = False Then
                MsgBox(TL("Please select a portfolio simulation method, or select 'Performance Statistics'"), _
                    MsgBoxStyle.Exclamation, _
                    TL("Invalid output statistics"))
            End If
            Return False
        End If

        If cmbTimeFrame.SelectedIndex < 0 Then
            If bSilent = False Then
                MsgBox(TL("Please select a timeframe."), _
                    MsgBoxStyle.Exclamation, _
                    TL("Invalid TimeFrame"))
            End If
            Return False
        End If

        If txtOutputFile.Text.Trim.Length = 0 Then
            If bSilent = False Then
                MsgBox(TL("Please enter a valid output filename."), _
                    MsgBoxStyle.Exclamation, _
                    TL("Invalid output filename"))
            End If
            Return False
        End If

        ' Runs fail validation unless the profile setting EnableDataForReports is on.
        If goProfile.EnableDataForReports = False Then
            If bSilent = False Then
                MsgBox(TL("Orders are not being saved.") + vbNewLine + _
                    TL("Please select 'Save Data for Reports and Portfolio Simulation' on the 'Test Settings' tab in the ToDo list."), _
                    MsgBoxStyle.Exclamation, _
                    TL("Orders are not saved"))
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' When the form closes, the UI is saved only if it validates silently. The experiment is then
    ''' always saved, marked as paused, and the process on goMouse is cancelled.
    ''' </summary>
    Private Sub frmStrategyFinder_Closing(ByVal sender As Object, _
     ByVal e As CancelEventArgs) Handles Me.Closing

        Dim sNativeStack As String = String.Empty
        Try

            If ValidateUI(True) = True Then
                SaveUI(moExperiment.Path)
            End If

            moExperiment.SaveExperiment(False)
            moExperiment.Paused = True
            CType(goMouse, IOTProcessStatus).CancelProcess()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Both validations must pass before Run. ValidateUI runs first, so a missing strategy is
    ''' reported before the parameter check uses cmbStrategy.Text.
    ''' </summary>
    Private Sub cmdRun_Click(ByVal sender As Object, _
     ByVal e As EventArgs) Handles cmdRun.Click

        Dim sNativeStack As String = String.Empty
        Try

            If ValidateUI(False) = False Then Exit Sub
            If ValidateParameters() = False Then Exit Sub

            Run()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Paused is set before the save and the cancel, so Run's Finally calls EnableControls while
    ''' the experiment is already paused.
    ''' </summary>
    Private Sub cmdPause_Click(ByVal sender As Object, _
     ByVal e As EventArgs) Handles cmdPause.Click

        Dim sNativeStack As String = String.Empty
        Try

            ' The Run button now continues the experiment instead of starting it fresh.
            cmdRun.Text = TL("Resume")
            moExperiment.Paused = True
            moExperiment.SaveExperiment(False)
            CType(goMouse, IOTProcessStatus).CancelProcess()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Clears Paused, so the next Run reinitializes the data tables instead of continuing.
    ''' </summary>
    Private Sub cmdStop_Click(ByVal sender As Object, _
     ByVal e As EventArgs) Handles cmdStop.Click

        Dim sNativeStack As String = String.Empty
        Try

            cmdRun.Text = TL("Run")
            moExperiment.Stopped = True
            moExperiment.Paused = False

            ' The Run button is enabled only when no run is active, for example when stopping a
            ' paused experiment. In that case no Finally block from Run will restore the controls,
            ' so they are restored here.
            If cmdRun.Enabled = True Then
                EnableControls("Ready.")
            End If

            moExperiment.SaveExperiment(False)
            CType(goMouse, IOTProcessStatus).CancelProcess()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the StrategyWizard folder under the application path in Explorer.
    ''' </summary>
    Private Sub cmdOpenFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOpenFolder.Click

        Dim sNativeStack As String = String.Empty
        Try

            Shell("explorer /e," & AppPath & "\StrategyWizard", AppWinStyle.NormalFocus)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Switches the form to another results file. A chosen file that cannot be opened as a CIni
    ''' aborts the load before the current experiment is touched.
    ''' </summary>
    Private Sub cmdLoad_Click(ByVal sender As Object, _
     ByVal e As EventArgs) Handles cmdLoad.Click

        Dim oIni As CIni
        Dim sNativeStack As String = String.Empty
        Try

            OpenFileDialog1.InitialDirectory = AppPath() & "\StrategyWizard\"
            OpenFileDialog1.FileName = System.IO.Path.GetFileName(moExperiment.Path)
            OpenFileDialog1.Filter = "Results files (*.otd)|*.otd"
            OpenFileDialog1.AddExtension = True
            OpenFileDialog1.DefaultExt = ".otd"
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.ShowReadOnly = False
            OpenFileDialog1.ValidateNames = True
            OpenFileDialog1.Title = TL("Select the file to load the results from.")

            If OpenFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim sFilename As String = OpenFileDialog1.FileName
                If System.IO.File.Exists(sFilename) = True Then
                    Try
                        ' The CIni object only checks that the file can be opened. It is disposed
                        ' straight away in the Finally block.
                        oIni = New CIni(sFilename, "Ini")
                    Catch ex As Exception
                        MsgBox(TL("The file '%1' cannot be used to load results from (%2).", sFilename, ex.Message), _
                            MsgBoxStyle.Exclamation, _
                            TL("Invalid file format"))
                        Exit Sub
                    Finally
                        If oIni IsNot Nothing Then oIni.Dispose()
                    End Try
                End If
                ' The current UI is saved to the old path before SetPath moves the experiment to
                ' the new file.
                SaveUI(moExperiment.Path)
                Text = TL("StrategyWizard: %1", sFilename)
                moExperiment.SetPath(sFilename)
                ' The experiment must be loaded before the chart and grid setup and LoadUI run,
                ' and UpdateUI comes last to draw the loaded results.
                moExperiment.LoadExperiment()
                SetExperimentInfo()
                Initialize2DChartUI()
                Initialize3DChartUI()
                LoadUI()
                InitGrid()
                UpdateUI()
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the UI and the experiment to a chosen file. Only a file that already exists is opened
    ''' as a CIni first, and a failure there cancels the save.
    ''' </summary>
    Private Sub cmdSaveAs_Click(ByVal sender As Object, _
     ByVal e As EventArgs) Handles cmdSaveAs.Click

        Dim oIni As CIni
        Dim sNativeStack As String = String.Empty
        Try

            SaveFileDialog1.InitialDirectory = AppPath() & "\StrategyWizard\"
            SaveFileDialog1.FileName = ""
            SaveFileDialog1.Filter = "Results files (*.otd)|*.otd"
            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.DefaultExt = ".otd"
            SaveFileDialog1.CheckPathExists = True
            SaveFileDialog1.Title = TL("Select the file to save the results to.")

            If SaveFileDialog1.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim sFilename As String = SaveFileDialog1.FileName
                If System.IO.File.Exists(sFilename) = True Then
                    Try
                        oIni = New CIni(sFilename, "Ini")
                    Catch ex As Exception
                        MsgBox(TL("The file '%1' cannot be used to save results to (%2).", sFilename, ex.Message), _
                            MsgBoxStyle.Exclamation, _
                            TL("Invalid file format"))
                        Exit Sub
                    Finally
                        If oIni IsNot Nothing Then oIni.Dispose()
                    End Try
                End If
                ' The UI settings go to the new file, while moExperiment keeps its current path.
                SaveUI(sFilename)
                moExperiment.SaveExperiment(True, sFilename)
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the experiment with a new one and clears all views. Only a Yes answer proceeds, so
    ''' No and Cancel both leave the experiment unchanged.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, _
     ByVal e As EventArgs) Handles cmdClear.Click

        Dim sNativeStack As String = String.Empty
        Try

            If MsgBoxResult.Yes <> MsgBox(TL("Do you really want to clear the experiment, and remove all parameters?"), _
                MsgBoxStyle.YesNoCancel, _
                TL("Clear Confirmation?")) Then Exit Sub

            NewExperiment()
            ' The empty experiment is saved straight away, before the list, charts and grid are
            ' reset to match it.
            moExperiment.SaveExperiment(True)

            lstExperiment.Items.Clear()
            sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations

            Initialize2DChartUI()
            Initialize3DChartUI()
            InitGrid()
            UpdateUI()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try

    End Sub

End Class
