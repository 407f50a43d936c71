Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' The report set-up: the strategies, time frame, symbols, dates and kind of report (detail or
''' summary). OK runs the strategies over the symbols through the reporting engine and opens
''' frmSymbolReport on their trades.
''' </summary>
Public Class frmReportSetup
    Inherits frmBase

    ''' <summary>
    ''' The controls are built and placed in code by the constructor below, and WithEvents lets the
    ''' cmdOK_Click handler below bind to cmdOK.Click.
    ''' </summary>
    Friend WithEvents lstStrategies As New CheckedListBox
    Friend WithEvents cmbTimeFrame As New ComboBox
    Friend WithEvents lstSymbols As New CheckedListBox
    Friend WithEvents dtpStart As New DateTimePicker
    Friend WithEvents dtpEnd As New DateTimePicker
    Friend WithEvents optDetail As New RadioButton
    Friend WithEvents optSummary As New RadioButton
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button
    Private ReadOnly mlblStrategies As New Label
    Private ReadOnly mlblSymbols As New Label
    Private ReadOnly mlblDates As New Label

    ''' <summary>
    ''' These are parallel arrays: the time frame at cmbTimeFrame index n has its periodicity and
    ''' compression at index n of each, because Initialize fills the combo in that same order.
    ''' </summary>
    Private msProfileName As String
    Private manPeriodicities() As enuPeriodicity
    Private manCompressions() As Short

    Public Sub New()
        MyBase.New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ' Every position below is a fixed pixel bound inside this 400 by 300 client area, so
        ' moving or resizing one control means checking its neighbours by hand.
        ClientSize = New Size(400, 300)
        mlblStrategies.SetBounds(8, 8, 184, 16)
        lstStrategies.SetBounds(8, 24, 184, 120)
        cmbTimeFrame.SetBounds(8, 152, 184, 21)
        cmbTimeFrame.DropDownStyle = ComboBoxStyle.DropDownList
        mlblSymbols.SetBounds(208, 8, 184, 16)
        lstSymbols.SetBounds(208, 24, 184, 149)
        mlblDates.SetBounds(8, 184, 184, 16)
        dtpStart.SetBounds(8, 200, 184, 21)
        dtpEnd.SetBounds(208, 200, 184, 21)
        dtpStart.Format = DateTimePickerFormat.Short
        dtpEnd.Format = DateTimePickerFormat.Short
        optDetail.SetBounds(8, 232, 184, 20)
        optSummary.SetBounds(208, 232, 184, 20)
        ' Summary starts as the chosen report, so optDetail must be clicked to get the detail
        ' report.
        optSummary.Checked = True
        cmdOK.SetBounds(224, 268, 80, 24)
        cmdCancel.SetBounds(312, 268, 80, 24)
        lstStrategies.CheckOnClick = True
        lstSymbols.CheckOnClick = True
        ' Enter clicks OK and Esc cancels; OK closes the dialog only by setting DialogResult at
        ' the end of a run, so a refused set-up keeps the dialog open.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.AddRange(New Control() {mlblStrategies, lstStrategies, cmbTimeFrame, mlblSymbols, lstSymbols, mlblDates, dtpStart, dtpEnd, optDetail, optSummary, cmdOK, cmdCancel})
    End Sub

    ''' <summary>
    ''' Lists the strategies (all ticked), their time frames and the engine's symbols; the dates are
    ''' the settings' symbol back-test dates where they are set, else the year to today.
    ''' </summary>
    Public Sub Initialize(ByVal sProfilePath As String, ByVal sProfileName As String, ByVal asStrategyNames() As String, ByVal anPeriodicities() As enuPeriodicity, ByVal anCompressions() As Short, ByVal tSettings As TypeAnalyzeSettings)
        msProfileName = sProfileName
        manPeriodicities = anPeriodicities
        manCompressions = anCompressions
        For Each sStrategy As String In asStrategyNames
            lstStrategies.Items.Add(sStrategy, True)
        Next
        ' anCompressions must be at least as long as anPeriodicities, or this loop throws an index
        ' error.
        For n As Integer = 0 To anPeriodicities.Length - 1
            cmbTimeFrame.Items.Add(CPeriod.GetDescription(anPeriodicities(n), anCompressions(n)))
        Next
        ' With no time frames nothing is selected, and Refusal then turns OK down.
        If cmbTimeFrame.Items.Count > 0 Then cmbTimeFrame.SelectedIndex = 0
        ' goReportingEngineLib is Nothing until CReportingEngineLib.Initialize runs, so that must
        ' come first or this line throws.
        lstSymbols.Items.AddRange(goReportingEngineLib.Symbols)
        ' Date.MinValue marks an unset date: an unset end gives today, and an unset start gives
        ' one year before whatever end was chosen.
        dtpEnd.Value = If(tSettings.dSymBTEndDate = Date.MinValue, Today, tSettings.dSymBTEndDate)
        dtpStart.Value = If(tSettings.dSymBTStartDate = Date.MinValue, dtpEnd.Value.AddYears(-1), tSettings.dSymBTStartDate)
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Symbol Performance Reports - %1", msProfileName)
        mlblStrategies.Text = TL("Strategies:")
        mlblSymbols.Text = TL("Symbols:")
        mlblDates.Text = TL("From and to:")
        optDetail.Text = TL("Performance detail")
        optSummary.Text = TL("Performance summary")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>
    ''' Refuses a set-up without a strategy, a time frame or a symbol, or starting after it ends.
    ''' </summary>
    Private Function Refusal() As String
        If lstStrategies.CheckedItems.Count = 0 OrElse cmbTimeFrame.SelectedIndex < 0 Then Return TL("Select a strategy and a time frame.")
        If lstSymbols.CheckedItems.Count = 0 Then Return TL("Select at least one symbol.")
        ' Only the day parts are compared, so a start and end on the same day pass whatever their
        ' times.
        If dtpStart.Value.Date > dtpEnd.Value.Date Then Return TL("The start date must not be after the end date.")
        ' An empty string means accepted; cmdOK_Click tests its length.
        Return String.Empty
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' FilterNativeException fills this with native exception details for the log.
        Dim sEH As String = String.Empty
        Try
            Dim sRefusal As String = Refusal()
            If sRefusal.Length > 0 Then
                ' Under automated testing the refusal is silent and the dialog simply stays open.
                If Not gbAutoTesting Then MsgBox(sRefusal, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' CPerformanceSummary inherits CPerformanceDetail, so both take trades through the
            ' same AddTrades; only the report built from them differs.
            Dim oReport As CPerformanceDetail = If(optDetail.Checked, New CPerformanceDetail, New CPerformanceSummary)
            Dim asSymbols(lstSymbols.CheckedItems.Count - 1) As String
            lstSymbols.CheckedItems.CopyTo(asSymbols, 0)
            For Each sSymbol As String In asSymbols
                ' Every checked symbol is run with every checked strategy on the one chosen time
                ' frame, e.g. 3 symbols and 2 strategies make 6 runs.
                For Each sStrategy As String In lstStrategies.CheckedItems
                    ' The run sets oDP through ByRef to the series it used, which AddTrades needs
                    ' beside the signals.
                    Dim oDP As CNSDPBase = Nothing
                    Dim oSignals As CSignalsExBase = goReportingEngineLib.RunStrategy(sStrategy, sSymbol, manPeriodicities(cmbTimeFrame.SelectedIndex), manCompressions(cmbTimeFrame.SelectedIndex), oDP)
                    oReport.AddTrades(sStrategy, oDP, oSignals, dtpStart.Value, dtpEnd.Value)
                Next
            Next

            Dim frm As New frmSymbolReport
            If optDetail.Checked Then
                frm.Initialize(oReport, asSymbols)
            Else
                ' When optDetail is unchecked, oReport was created as a CPerformanceSummary, so
                ' this cast holds.
                frm.Initialize(CType(oReport, CPerformanceSummary), asSymbols)
            End If
            ' The report form is shown modeless with no owner, so it stays open after this dialog
            ' closes and is disposed.
            frm.Show()
            DialogResult = DialogResult.OK
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sEH)
            ' DialogResult is left unset after an error, so the dialog stays open.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, True)
        End Try
    End Sub

End Class
