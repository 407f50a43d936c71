' Shows one performance report at a time in a report viewer, for the symbol picked from a list. A
' caller first calls one of the three Initialize overloads, which sets the title, keeps the engine
' object, records which report type applies and binds the symbol array to the list. Each selection
' change then asks the matching engine object for that symbol's report. Load and Closing share an
' INI table in the application folder, under one key, to restore and save the window state and
' position between sessions.
Option Strict On
Option Explicit On

Imports System
Imports ObroVia
Imports BradaTia
Imports System.ComponentModel

Friend Class frmSymbolReport

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' INI_DB names the settings file, which msINI_PATH joins to the application folder; INI_TABLE
    ''' is the table inside it that both Load and Closing open.
    ''' </summary>
    Private INI_DB As String = "OT.otd"
    Private INI_TABLE As String = "INI"
    Private INI_ITEM_WINDOW_STATE As String = "WindowState"
    Private REPORT_NAME As String = "SymbolPerformanceReports"
    Private moPerfDetail As CPerformanceDetail
    Private moPerfSummary As CPerformanceSummary
    Private moEquity As CEquity
    Private mnReportType As enuReportTypes
    Private msINI_PATH As String = AppPath() & "\" & INI_DB
    Private msCurrentSymbol As String
    Private Sub frmReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sEH As String = String.Empty
        Try

            Dim oIni As CIni
            Dim nWindowState As System.Windows.Forms.FormWindowState
            oIni = New CIni(msINI_PATH, INI_TABLE)
            ' Closing builds this same key from the form Name and REPORT_NAME, so a change here
            ' must be made there too, or saved settings are no longer found.
            Dim sKey As String = Name & "_" & REPORT_NAME
            ' With no saved value the form opens maximized; Closing stores the state as an
            ' Integer, which is cast back here.
            nWindowState = CType(oIni.LoadData(sKey, "WindowState", System.Windows.Forms.FormWindowState.Maximized), System.Windows.Forms.FormWindowState)
            ' Only a saved Normal state brings back the stored location and size, and any other
            ' saved state opens maximized.
            If nWindowState = System.Windows.Forms.FormWindowState.Normal Then
                '   Position window by the last saved positioning parameters
                oIni.RestoreFormPosition(Me, sKey, Location, Size)
                oIni.Dispose()
                WindowState = nWindowState
            Else
                WindowState = System.Windows.Forms.FormWindowState.Maximized
            End If

            oIni.Dispose()

            goMouse.Done()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, True)
        End Try
    End Sub
    Private Sub frmReport_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim sEH As String = String.Empty
        Try
            Dim oIni As CIni
            oIni = New CIni(msINI_PATH, INI_TABLE)
            Dim sKey As String = Name & "_" & REPORT_NAME
            ' A minimized form is not saved, so the state and position from the last non-minimized
            ' close remain in the file.
            If WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
                oIni.SaveData(sKey, INI_ITEM_WINDOW_STATE, CInt(Me.WindowState))
                oIni.SaveFormPosition(Me, sKey)
            End If
            oIni.Dispose()
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, True)
        End Try

    End Sub

    Private Sub lstSymbols_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSymbols.SelectedIndexChanged
        Dim sEH As String = String.Empty

        Try

            Dim sSymbol As String = CStr(lstSymbols.Items(lstSymbols.SelectedIndex))
            ' The comparison ignores case, so "abc" after "ABC" does not rebuild the report. On
            ' the first selection msCurrentSymbol is Nothing, which StrComp treats as an empty
            ' string, so any non-empty symbol loads.
            If StrComp(sSymbol, msCurrentSymbol, CompareMethod.Text) <> 0 Then
                goMouse.Busy()
                ' Equity mode has no case here, so the report source is left as it was, but the
                ' symbol is still recorded below.
                Select Case mnReportType
                    Case enuReportTypes.PerformanceDetail
                        crvReport.ReportSource = moPerfDetail.GetSymbolReport(sSymbol)
                    Case enuReportTypes.PerformanceSummary
                        crvReport.ReportSource = moPerfSummary.GetSymbolReport(sSymbol)
                End Select
                ' This is set only after the source is assigned, so if GetSymbolReport throws,
                ' selecting the same symbol again tries once more.
                msCurrentSymbol = sSymbol
                goMouse.Done()
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, True)
        End Try
    End Sub
    Public Sub Initialize(ByVal oPerfDetail As RalviVio.CPerformanceDetail, ByVal asSymbols() As String)
        Text = TL("Symbol Performance Detail Viewer")
        moPerfDetail = oPerfDetail
        mnReportType = enuReportTypes.PerformanceDetail
        lstSymbols.DataSource = asSymbols
    End Sub

    Public Sub Initialize(ByVal oPerfSummary As RalviVio.CPerformanceSummary, ByVal asSymbols() As String)
        Text = TL("Symbol Performance Summary Viewer")
        moPerfSummary = oPerfSummary
        mnReportType = enuReportTypes.PerformanceSummary
        ' Drill-down is turned off for summary and equity reports and left at its default for
        ' detail reports.
        crvReport.EnableDrillDown = False
        lstSymbols.DataSource = asSymbols
    End Sub

    ''' <summary>
    ''' Equity mode uses the summary title, and lstSymbols_SelectedIndexChanged does not load an
    ''' equity report for any symbol.
    ''' </summary>
    Public Sub Initialize(ByVal oEquity As RalviVio.CEquity, ByVal asSymbols() As String)
        Text = TL("Symbol Performance Summary Viewer")
        moEquity = oEquity
        mnReportType = enuReportTypes.Equity
        crvReport.EnableDrillDown = False
        lstSymbols.DataSource = asSymbols
    End Sub

    ''' <summary>
    ''' Sets tooltip text through TL, so it shows in the current language.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        ToolTip1.SetToolTip(lstSymbols, TL("List of symbols you can view detailed performance reports on."))
        ToolTip1.SetToolTip(crvReport, TL("Report document."))
    End Sub
End Class
