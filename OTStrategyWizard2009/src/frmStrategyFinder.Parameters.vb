' Handles the Parameters side of the strategy finder form, where the user builds a list of
' strategy parameters to vary, runs an optimizer over them and reviews the results. Parameters
' come in through the strategy settings editor's callback or through editing a list entry. Both
' paths go through the frmParamValues dialog and then into moExperiment, which is saved after
' every change. DisplayExperiment then rebuilds lstExperiment from moExperiment, so list positions
' and experiment indices stay in step. During a run, Experiment_Progress adds one statistics row
' per iteration, and Experiment_StatusBarUpdate reports the speed from a start point it records
' first.
Option Strict On

Imports System.Runtime.InteropServices.Marshal
Imports C1.Win.C1TrueDBGrid
Imports C1.Win.C1Chart
Imports ObroVia
Imports RalviVio.CReportElementStatistics
Imports BradaTia.modUtility
Imports BradaTia.modUtilityMain
Imports BradaTia
Imports OTVotingEngine2009

Partial Friend Class frmStrategyFinder
    Inherits ObroVia.frmBase

    ''' <summary>
    ''' Start time and iteration count captured when Experiment_StatusBarUpdate is called with
    ''' bInitialize True; later calls measure the average time per strategy from this point.
    ''' </summary>
    Private mdtStartTime As Date
    Private mlStartIteration As Long

#Region " Parameters "
    ''' <summary>
    ''' Deletes the selected parameter from both the list box and the experiment, using one index
    ''' for both. This relies on DisplayExperiment adding exactly one list item per experiment
    ''' parameter, in the same order.
    ''' </summary>
    Private Sub cmdDeleteParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteParam.Click
       Dim sSource As String = String.Empty

       Try

          Dim nIndex As Integer

          If lstExperiment.SelectedIndices.Count = 1 Then
             nIndex = lstExperiment.SelectedIndex
             lstExperiment.Items.RemoveAt(nIndex)
             moExperiment.Delete(nIndex)
             ' The experiment is saved immediately, so the deletion is persisted without further
             ' user action.
             moExperiment.SaveExperiment(True)
          Else
             MsgBox(TL("Select one variable to delete!"), CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), "Strategy Wizard")
          End If

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          ' FilterNativeException runs as an exception filter, before the stack unwinds, and fills
          ' sSource with native details for the log. When it returns False the exception is not
          ' caught here and propagates to the caller; every handler in this file follows the same
          ' pattern.
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a parameter in the list behaves exactly like pressing the edit button.
    ''' </summary>
    Private Sub lstExperiment_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstExperiment.DoubleClick
       Dim sSource As String = String.Empty

       Try

          cmdEditParam_Click(sender, e)

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Opens the value dialog for the one selected parameter in edit mode. AddParam is given bEdit
    ''' True, so the parameter is changed and saved but not appended to the experiment again.
    ''' </summary>
    Private Sub cmdEditParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditParam.Click
       Dim sSource As String = String.Empty

       Try

          Dim nIndex As Integer
          Dim oParam As CParam

          If lstExperiment.SelectedIndices.Count = 1 Then
             nIndex = lstExperiment.SelectedIndex
             oParam = moExperiment.Item(nIndex)
             AddParam(oParam, True, True)
          Else
             MsgBox(TL("Select one variable to edit!"), CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), "Strategy Wizard")
          End If

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Opens the settings editor of the selected strategy file, found under the application's
    ''' Strategies folder as "&lt;strategy name&gt;.ots". AddressOf AddParam binds to the
    ''' six-argument overload, which the editor calls for each setting the user picks as a
    ''' parameter.
    ''' </summary>
    Private Sub cmdAddParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddParam.Click
       Dim sSource As String = String.Empty
       Try
          If cmbStrategy.SelectedIndex >= 0 Then
             CType(goVote, CStrategyManager).EditSettingsEx(goProfile.Name, AppPath() & "\Strategies\" & cmbStrategy.Text & ".ots", AddressOf AddParam)
             ' Brings the form back in front once the settings editor is done.
             Me.BringToFront()
          Else
             MsgBox("Please select a strategy first.", CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle))
          End If

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Callback target for the strategy settings editor. It wraps the chosen setting's path, field
    ''' type and display range into a new CParam, then hands it to the main AddParam as a new entry
    ''' (bEdit False).
    ''' </summary>
    Private Sub AddParam(ByVal asParam() As String, ByVal nType As enuFieldType, ByVal bDisplayValues As Boolean, _
                         ByVal fDisplayMin As Single, ByVal fDisplayMax As Single, ByVal fDisplayIncrement As Single)
       Dim oParam As New CParam

       oParam.asParam = asParam
       oParam.nType = nType
       oParam.fMin = fDisplayMin
       oParam.fMax = fDisplayMax
       oParam.fIncrement = fDisplayIncrement
       AddParam(oParam, False, bDisplayValues)
    End Sub

    ''' <summary>
    ''' Shows the value dialog for one parameter and writes the choice back into it. The result is
    ''' either one fixed value (min = max = value, increment 0) or a range the optimizer steps
    ''' through. After the dialog closes, the list and the permutation count on the status bar are
    ''' always refreshed, even when the dialog is cancelled.
    ''' </summary>
    Private Sub AddParam(ByVal oParam As CParam, ByVal bEdit As Boolean, ByVal bDisplayCurrentValues As Boolean)
       Dim fValue As Single
       Dim fMin As Single
       Dim fMax As Single
       Dim fIncrement As Single
       Dim bDoNotTest As Boolean
       Dim bCheckedValue As Boolean
       Dim frmParamValue As New frmParamValues
       Dim sParamName As String

       ' The first path element is replaced with the currently selected strategy, so the parameter
       ' belongs to that strategy whatever path it arrived with.
       oParam.asParam(0) = cmbStrategy.Text
       sParamName = String.Join("\", oParam.asParam)

       ' The flag pair works out as: editing gives (True, False), adding with current values gives
       ' (True, True), and adding without them gives (False, False).
       frmParamValue.Initialize(oParam, bEdit Or bDisplayCurrentValues, Not (bEdit) And bDisplayCurrentValues)
       If frmParamValue.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
          ' A true/false field has no numeric range in the dialog. The user either fixes it to
          ' checked or unchecked, or leaves it open so that both states are tested.
          If oParam.nType = enuFieldType.OTTrueFalse Then
             frmParamValue.GetValues(bDoNotTest, bCheckedValue)
             If bDoNotTest Then
                ' VB converts True to -1 and False to 0, so a fixed checked value is stored as -1.
                ' DisplayExperiment treats any nonzero value as checked.
                fValue = CSng(bCheckedValue)
             Else
                ' Testing both states is expressed as the range -1 to 0 in steps of 1, which
                ' covers exactly the two Boolean values: True (-1) and False (0).
                fValue = 0
                fIncrement = 1
                fMax = 0
                fMin = -1
             End If
          Else
             frmParamValue.GetValues(bDoNotTest, fValue, fMin, fMax, fIncrement)
          End If


          ' A fixed value collapses the range to a single point with increment 0. A tested range
          ' starts the current value at its minimum, e.g. 5 to 20 step 5 begins at 5.
          If bDoNotTest Then
             oParam.fValue = fValue
             oParam.fMin = fValue
             oParam.fMax = fValue
             oParam.fIncrement = 0
          Else
             oParam.fValue = fMin
             oParam.fMin = fMin
             oParam.fMax = fMax
             oParam.fIncrement = fIncrement
          End If

          ' Only new parameters are appended. An edited parameter is already in the experiment and
          ' is updated in place through oParam.
          If Not (bEdit) Then moExperiment.Add(oParam)
          moExperiment.SaveExperiment(True)

       End If

       DisplayExperiment()
       sbMainStatus.Panels(2).Text = "Strategy Permutations: " & moExperiment.CalculateStrategyPermutations()
       frmParamValue.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds the parameter list from scratch, one line per experiment entry in experiment order,
    ''' which the delete and edit handlers rely on for their index mapping.
    ''' </summary>
    Private Sub DisplayExperiment()
       Dim oParam As CParam
       Dim sParamName As String
       Dim nCounter As Integer

       lstExperiment.Items.Clear()
       For nCounter = 0 To moExperiment.Count - 1
          oParam = CType(moExperiment.Item(nCounter), CParam)

          'fix so that the param name shows up in the list
          sParamName = oParam.FullName

          ' True/false parameters display as Checked, Unchecked or "Checked / Unchecked" instead
          ' of numbers. A fixed nonzero value (such as -1) counts as checked.
          If oParam.nType = enuFieldType.OTTrueFalse Then
             If oParam.fMin = oParam.fMax Then
                lstExperiment.Items.Add(sParamName & ": " & TIIf(oParam.fMin <> 0, TL("Checked"), TL("Unchecked")))
             Else
                lstExperiment.Items.Add(sParamName & ": " & TL("Checked / Unchecked"))
             End If
          Else
             ' A fixed numeric value shows alone, e.g. "Name: 5". A range shows as min, max and
             ' increment, e.g. "Name: 5 -->20 (5)".
             If oParam.fMin = oParam.fMax Then
                lstExperiment.Items.Add(sParamName & ": " & CStr(oParam.fMin))
             Else
                lstExperiment.Items.Add(sParamName & ": " & CStr(oParam.fMin) & " -->" & CStr(oParam.fMax) & " (" + CStr(oParam.fIncrement) + ")")
             End If
          End If
       Next
    End Sub

    ''' <summary>
    ''' Called once per optimizer iteration. It turns the iteration's statistics into one row of
    ''' mdtStatistics, then saves the experiment and refreshes the UI. Back-test (BT) and
    ''' forward-test (FT) figures fill matching column sets, and the FT/BT deviation columns compare
    ''' the two.
    ''' </summary>
    Public Sub Experiment_Progress(ByVal oStatistics As CStatistics, ByVal nIteration As Long)
       Dim sSource As String = String.Empty

       Dim nCounter As Integer
       Dim drRow As DataRow
       Dim sParameters As String

       Try

          drRow = moExperiment.mdtStatistics.NewRow
          drRow.Item("Iteration") = nIteration

          ' Each parameter's current value goes into its own "Param n" column, where n is its
          ' index in the experiment. The values are also joined into one text, e.g. values 5 and
          ' 10.5 give "5, 10.5".
          For nCounter = 0 To moExperiment.Count - 1
             drRow.Item("Param " + CStr(nCounter)) = moExperiment.Item(nCounter).fValue
             sParameters = sParameters + TIIf(nCounter > 0, ", ", "") + CStr(moExperiment.Item(nCounter).fValue)
          Next

          drRow.Item("Parameters") = sParameters
          ' With a simulation method set, the ROI figure fills the ROI columns and APR is left
          ' null. Without one, the same fROI value is written to the APR column and the ROI
          ' columns are null. The FT block and the ROI deviation columns below follow the same
          ' rule.
          If moExperiment.SimulationMethod.Length > 0 Then
             drRow.Item("BT ROI") = oStatistics.moBTEquityStatistics.fROI * 100
             drRow.Item("BT APR") = DBNull.Value
             ' The return-to-drawdown ratio uses raw fractions, not the percent values stored
             ' elsewhere, e.g. ROI 0.2 over drawdown 0.1 gives 2. A zero drawdown is recorded as 0
             ' rather than dividing by zero.
             If oStatistics.moBTEquityStatistics.fMaxDrawDownPercent <> 0 Then
                drRow.Item("BT ROI / WDD") = oStatistics.moBTEquityStatistics.fROI / oStatistics.moBTEquityStatistics.fMaxDrawDownPercent
             Else
                drRow.Item("BT ROI / WDD") = 0
             End If
          Else
             drRow.Item("BT APR") = oStatistics.moBTEquityStatistics.fROI * 100
             drRow.Item("BT ROI") = DBNull.Value
             drRow.Item("BT ROI / WDD") = DBNull.Value
          End If
          drRow.Item("BT NT") = oStatistics.moBTEquityStatistics.nNumberOfTrades
          ' Hit rate, gain per trade and drawdown are multiplied by 100 so that the grid shows
          ' percentages.
          drRow.Item("BT HR") = oStatistics.moBTEquityStatistics.dblHR * 100
          drRow.Item("BT PPT") = oStatistics.moBTEquityStatistics.fAvgGainPercent * 100
          drRow.Item("BT Prof %") = oStatistics.moBTEquityStatistics.dblNetProfit
          drRow.Item("BT WDD") = oStatistics.moBTEquityStatistics.fMaxDrawDownPercent * 100
          drRow.Item("BT Avg Win") = oStatistics.moBTEquityStatistics.dblAvgWinDollar
          drRow.Item("BT Avg Loss") = oStatistics.moBTEquityStatistics.dblAveLossDollar
          ' A zero average loss would make the ratio divide by zero, so 0 is stored instead.
          If oStatistics.moBTEquityStatistics.dblAveLossDollar <> 0 Then
             drRow.Item("BT Avg Win / Avg Loss") = oStatistics.moBTEquityStatistics.dblAvgWinDollar / oStatistics.moBTEquityStatistics.dblAveLossDollar
          Else
             drRow.Item("BT Avg Win / Avg Loss") = 0
          End If
          drRow.Item("BT Gain StdDev") = oStatistics.moBTEquityStatistics.fGainStandardDeviation

          If moExperiment.SimulationMethod.Length > 0 Then
             drRow.Item("FT ROI") = oStatistics.moFTEquityStatistics.fROI * 100
             If oStatistics.moFTEquityStatistics.fMaxDrawDownPercent <> 0 Then
                drRow.Item("FT ROI / WDD") = oStatistics.moFTEquityStatistics.fROI / oStatistics.moFTEquityStatistics.fMaxDrawDownPercent
             Else
                drRow.Item("FT ROI / WDD") = 0
             End If
             drRow.Item("FT APR") = DBNull.Value
          Else
             drRow.Item("FT APR") = oStatistics.moFTEquityStatistics.fROI * 100
             drRow.Item("FT ROI") = DBNull.Value
             drRow.Item("FT ROI / WDD") = DBNull.Value
          End If
          drRow.Item("FT NT") = oStatistics.moFTEquityStatistics.nNumberOfTrades
          drRow.Item("FT HR") = oStatistics.moFTEquityStatistics.dblHR * 100
          drRow.Item("FT PPT") = oStatistics.moFTEquityStatistics.fAvgGainPercent * 100
          drRow.Item("FT Prof %") = oStatistics.moFTEquityStatistics.dblNetProfit
          drRow.Item("FT WDD") = oStatistics.moFTEquityStatistics.fMaxDrawDownPercent * 100
          drRow.Item("FT Avg Win") = oStatistics.moFTEquityStatistics.dblAvgWinDollar
          drRow.Item("FT Avg Loss") = oStatistics.moFTEquityStatistics.dblAveLossDollar
          If oStatistics.moFTEquityStatistics.dblAveLossDollar <> 0 Then
             drRow.Item("FT Avg Win / Avg Loss") = oStatistics.moFTEquityStatistics.dblAvgWinDollar / oStatistics.moFTEquityStatistics.dblAveLossDollar
          Else
             drRow.Item("FT Avg Win / Avg Loss") = 0
          End If
          drRow.Item("FT Gain StdDev") = oStatistics.moFTEquityStatistics.fGainStandardDeviation

          If moExperiment.SimulationMethod.Length > 0 Then
             drRow.Item("FT/BT Deviation ROI/WDD") = oStatistics.mfDeviationROIWDD
             drRow.Item("FT/BT Deviation ROI") = oStatistics.mfDeviationROI
          Else
             drRow.Item("FT/BT Deviation ROI/WDD") = DBNull.Value
             drRow.Item("FT/BT Deviation ROI") = DBNull.Value
          End If

          drRow.Item("FT/BT Deviation PPT") = oStatistics.mfDeviationPPT
          drRow.Item("FT/BT Deviation HR") = oStatistics.mfDeviationHR
          drRow.Item("FT/BT Deviation Avg Win") = oStatistics.mfDeviationAvgWin
          drRow.Item("FT/BT Deviation Avg Win/Avg Loss") = oStatistics.mfDeviationAvgWinAvgLoss
          drRow.EndEdit()

          ' The row is added only after all columns are set, then the experiment is saved (passing
          ' False here, as opposed to True when parameters change). The UI is refreshed so the
          ' grid shows the new iteration.
          moExperiment.mdtStatistics.Rows.Add(drRow)
          moExperiment.SaveExperiment(False)
          UpdateUI()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, False)
       End Try
    End Sub

#End Region

    ''' <summary>
    ''' Must be called once with bInitialize True before a run to set the reference time and
    ''' iteration. Later calls show how many strategies have been searched, the average time per
    ''' strategy and, for the exhaustive optimizer, an estimate of the time remaining.
    ''' </summary>
    Public Sub Experiment_StatusBarUpdate(ByVal nIteration As Long, ByVal bInitialize As Boolean)
       Dim dblDay As Double
       Dim dblHour As Double
       Dim dtNow As DateTime

       If bInitialize Then
          mdtStartTime = Now()
          mlStartIteration = nIteration
       Else
          Dim dblMinute As Double
          Dim dblSecond As Double

          dtNow = Now()
          ' Nothing is updated until at least one iteration has completed since initialization,
          ' which also keeps the division below from using zero.
          If nIteration > mlStartIteration Then
             sbMainStatus.Panels(0).Text = TL("Strategies searched: " & CStr(nIteration))

             sbMainStatus.Panels(2).Text = TL("")
             If moExperiment.CalculateStrategyPermutations > 0 Then
                sbMainStatus.Panels(2).Text = TL("Strategy Permutations: " & CStr(moExperiment.CalculateStrategyPermutations))
             End If

             ' Average seconds per strategy since the reference point, e.g. 100 seconds over 40
             ' iterations gives 2.5, shown as "2 seconds per strategy."
             dblSecond = (dtNow - mdtStartTime).TotalSeconds / (nIteration - mlStartIteration)
             Dim sTimeElapsed As String = String.Empty
             dblMinute = Math.Floor(dblSecond / 60)
             dblHour = Math.Floor(dblMinute / 60)

             ' The seconds are floored before conversion to Integer, so they never round up to 60.
             ' For 3725 seconds this gives 62 minutes and 1 hour, then 2 minutes and 5 seconds,
             ' shown as "1 hour, 2 minutes and 5 seconds per strategy."
             Dim nCalSeconds As Integer = CType(Math.Floor(dblSecond Mod 60), Integer)
             Dim nCalMinutes As Integer = CType(dblMinute Mod 60, Integer)

             ' Hours appear only when at least one whole hour per strategy has passed. Minutes
             ' appear when there are hours or a nonzero minute count, and seconds always appear.
             If dblHour > 0 Then sTimeElapsed = TL(dblHour & " hour" & (CType(IIf(dblHour = 1, "", "s"), String)) & ", ")
             If dblHour > 0 Or nCalMinutes > 0 Then _
              sTimeElapsed &= TL(nCalMinutes & " minute" & (CType(IIf(nCalMinutes = 1, "", "s"), String)) + " and ")

             sTimeElapsed &= TL(nCalSeconds & " second" & (CType(IIf(nCalSeconds = 1, "", "s"), String)) & " per strategy.")

             'uncommented to show progress by the exhaustive optimizer
             If TypeOf (moExperiment.Optimizer) Is COptimizerExhaustive Then
                dblSecond = (moExperiment.Permutations - nIteration) * ((dtNow - mdtStartTime).TotalMinutes / (nIteration - mlStartIteration))
                'Secondary (more important) time remaining estimate...
                Dim sRemainingTime As String = String.Empty

                dblMinute = Math.Floor(dblSecond / 60)
                dblHour = Math.Floor(dblMinute / 24)

                nCalMinutes = CType(Math.Floor(dblSecond Mod 60), Integer)
                dblDay = dblMinute Mod 24

                If dblHour > 0 Then sRemainingTime = TL(dblHour & " day" & (CType(IIf(dblHour = 1, "", "s"), String)) & ", ")
                If dblHour > 0 Or dblDay > 0 Then _
                 sRemainingTime &= TL(dblDay & " hour" & (CType(IIf(dblDay = 1, "", "s"), String)) + " and ")

                sRemainingTime &= TL(nCalMinutes & " minute" & (CType(IIf(nCalMinutes = 1, "", "s"), String)) & " remaining. ")

                ' The remaining-time text is placed in front of the per-strategy time so both
                ' share status panel 1.
                sTimeElapsed = sRemainingTime + sTimeElapsed

             End If


             sbMainStatus.Panels(1).Text = sTimeElapsed

          End If
       End If
    End Sub

    ''' <summary>
    ''' Creates a strategy from the one selected statistics row. SetExperimentInfo runs first so the
    ''' experiment reflects the form's current settings.
    ''' </summary>
    Private Sub cmdCreateStrategy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateStrategy.Click
       Dim sSource As String = String.Empty

       Try

          Dim drv As DataRowView

          SetExperimentInfo()
          If tdbStatistics.SelectedRows.Count = 1 Then
             ' The grid's selected row is looked up through mdvStatistics, so the row chosen is
             ' the one shown at that position in the view's current order.
             drv = CType(mdvStatistics.Item(CInt(tdbStatistics.SelectedRows(0))), DataRowView)
             moExperiment.CreateStrategy(moStrategyMgr, drv)
          Else
             MsgBox(TL("Select one record to create strategy for!"), CType(MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), "Strategy Wizard")
          End If

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Reloads the experiment and re-initializes the grid before opening the optimizer's own
    ''' settings dialog. The experiment is saved only when that dialog reports a change by returning
    ''' True.
    ''' </summary>
    Private Sub cmdEditSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditSettings.Click
       Dim sSource As String = String.Empty

       Try

          moExperiment.LoadExperiment()
          InitGrid()

          If moExperiment.Optimizer.EditSettings() Then
             moExperiment.SaveExperiment(False)
          End If

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Handles both optimizer radio buttons. It exits when no experiment exists yet, which keeps
    ''' the handler from touching a Nothing experiment.
    ''' </summary>
    Private Sub optGA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optGA.CheckedChanged, optExhaustive.CheckedChanged
       Dim sSource As String = String.Empty
       Try

          If moExperiment Is Nothing Then Exit Sub

          ' Each switch assigns a newly created optimizer, so settings made on the previous
          ' optimizer object are not carried over.
          If optExhaustive.Checked Then
             moExperiment.Optimizer = New COptimizerExhaustive
          Else
             moExperiment.Optimizer = New COptimizerFastSearch
          End If
          ' The settings button is disabled for the exhaustive optimizer and enabled for the fast
          ' search.
          cmdEditSettings.Enabled = Not (TypeOf moExperiment.Optimizer Is COptimizerExhaustive)

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose which statistics columns are visible. Each column's visibility is
    ''' applied to the grid and stored in the experiment's ini file under section "StrategyWizard",
    ''' key "Column_&lt;name&gt;".
    ''' </summary>
    Private Sub cmdConfigureGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfigureGrid.Click
       Dim sSource As String = String.Empty

       Try

          Dim dlgGrid As frmConfigureGrid
          Dim oIni As CIni
          Dim oCol As C1DisplayColumn

          dlgGrid = New frmConfigureGrid
          dlgGrid.Initialize(tdbStatistics)
          If dlgGrid.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
             oIni = New CIni(moExperiment.Path, "Ini")
             For Each oCol In tdbStatistics.Splits(0).DisplayColumns
                oCol.Visible = dlgGrid.GetValue((oCol.Name))
                oIni.SaveData("StrategyWizard", "Column_" + oCol.Name, oCol.Visible)
             Next
             ' The ini object is disposed only after every column has been written.
             oIni.Dispose()
          End If
          dlgGrid.Dispose()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub


    ''' <summary>
    ''' This handler and the four that follow redraw the 2D chart whenever one of its parameter,
    ''' output, shape, size or average options changes.
    ''' </summary>
    Private Sub cmbParam1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbParam1.SelectedIndexChanged
       Dim sSource As String = String.Empty

       Try

          Update2DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    Private Sub cmbOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOutput.SelectedIndexChanged
       Dim sSource As String = String.Empty

       Try

          Update2DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    Private Sub cmbShape_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbShape.SelectedIndexChanged
       Dim sSource As String = String.Empty

       Try

          Update2DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    Private Sub cmbSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSize.SelectedIndexChanged
       Dim sSource As String = String.Empty

       Try

          Update2DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    Private Sub chkDisplayAvg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayAvg.CheckedChanged
       Dim sSource As String = String.Empty

       Try

          Update2DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    ''' <summary>
    ''' Changing either axis parameter of the 3D chart redraws it, here and in the handler below.
    ''' </summary>
    Private Sub cmb3DParam1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb3DParam1.SelectedIndexChanged
       Dim sSource As String = String.Empty

       Try

          Update3DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

    Private Sub cmb3DParam2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb3DParam2.SelectedIndexChanged
       Dim sSource As String = String.Empty

       Try

          Update3DChart()

       Catch ex As System.Exception When FilterNativeException(GetExceptionPointers(), sSource)
          LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sSource, True)
       End Try
    End Sub

End Class
