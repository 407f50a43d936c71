Option Strict Off
Option Explicit On

''' <summary>
''' The pattern manager's window: the patterns looked for (unchecking one leaves it out) and the
''' patterns found in the symbol analysed last. The pattern engine (OTPatternEngine2009's
''' CPatternManager, which uses this window) is created by its ProgID.
''' </summary>
Public Class frmPatternTool
    Inherits ObroVia.frmBase

    Private Const PATTERNMANAGER_PROGID As String = "OTPatternEngine2009.CPatternManager"

    Friend WithEvents lstPatterns As CheckedListBox
    Friend WithEvents lstResults As ListBox
    ''' <summary>
    ''' Late-bound: with Option Strict Off, calls such as LoadPatterns and Describe are resolved at
    ''' run time, so a misspelt member fails only when it is reached.
    ''' </summary>
    Private moPatternMgr As Object
    Private moWalkForward As IOTWalkForward
    Private moSignalWatch As IOTSignalWatch
    Private mbInitialized As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        lstPatterns = New CheckedListBox With {.Dock = DockStyle.Left, .Width = 180, .CheckOnClick = True}
        lstResults = New ListBox With {.Dock = DockStyle.Fill}
        Controls.Add(lstResults)
        Controls.Add(lstPatterns)
        ClientSize = New Size(560, 300)
        Text = TL("Pattern Manager")
    End Sub

    Public ReadOnly Property Initialized() As Boolean
        Get
            Return mbInitialized
        End Get
    End Property

    ''' <summary>
    ''' The patterns found in the symbol analysed last, one line each.
    ''' </summary>
    Public ReadOnly Property ResultLines() As String()
        Get
            Return lstResults.Items.Cast(Of String)().ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Must run before AnalyzePatternForSymbol, PlotPatterns or any check of a pattern, since each
    ''' of them calls moPatternMgr, which stays Nothing until the engine is created here.
    ''' </summary>
    Public Sub Initialize(ByVal oWalkForward As IOTWalkForward, ByVal oSignalWatch As IOTSignalWatch)
        moWalkForward = oWalkForward
        moSignalWatch = oSignalWatch
        moPatternMgr = CreateObject(PATTERNMANAGER_PROGID)
        moPatternMgr.LoadPatterns()
        lstPatterns.Items.Clear()
        ' Every ID is added checked, to match the engine's default settings. The item text is the
        ' pattern's unique ID, which lstPatterns_ItemCheck hands back to SetPatternEnabled.
        For Each sPatternID As String In moPatternMgr.PatternIDs()
            lstPatterns.Items.Add(sPatternID, True)
        Next
        mbInitialized = True
    End Sub

    Public Sub AnalyzePatternForSymbol(ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, _
                                       ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Text = TL("Pattern Manager - %1", oDP.Symbol)
        ' The engine keeps results under the symbol, periodicity and compression, so Describe must
        ' be given the same three values to read back this analysis.
        moPatternMgr.AnalyzeSymbol(oSymbol, oDP, oIndicatorLib, nPeriodicity, nCompression)
        lstResults.Items.Clear()
        lstResults.Items.AddRange(moPatternMgr.Describe(oDP.Symbol, nPeriodicity, nCompression))
        ' This placeholder is then also what ResultLines returns.
        If lstResults.Items.Count = 0 Then lstResults.Items.Add(TL("No patterns found."))
    End Sub

    Public Sub PlotPatterns(ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
        moPatternMgr.PlotPatterns(oDP, oIndicatorLib, oPlot)
    End Sub

    Public Sub Shutdown()
        mbInitialized = False
        Close()
        Dispose()
    End Sub

    Private Sub lstPatterns_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstPatterns.ItemCheck
        ' ItemCheck is raised before the check state changes, so e.NewValue holds the state the
        ' user chose, while the item's current state is still the old one.
        moPatternMgr.SetPatternEnabled(CStr(lstPatterns.Items(e.Index)), e.NewValue = CheckState.Checked)
    End Sub

End Class
