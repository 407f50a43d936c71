Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia
Imports OTToolbars2009

''' <summary>
''' The main window's side of the toolbars (CToolBars.Initialize takes it): it carries out the
''' commands their buttons send. Of the program's toolbars only the seasonality toolbar sends one,
''' SeasonalityDisplay, which opens the Seasonality Tool (goGlobals.goSeasonalityModule); the
''' other commands have no toolbar in the program and do nothing.
''' </summary>
Public Class CToolbarExecute
    Implements INSToolbarExecute

    ''' <summary>
    ''' The Seasonality Tool is created on the first call only and kept in
    ''' goGlobals.goSeasonalityModule, so later calls, and any other code reading that global, reuse
    ''' the same instance with whatever state it holds.
    ''' </summary>
    Public Sub SeasonalityDisplay() Implements INSToolbarExecute.SeasonalityDisplay
        If goGlobals.goSeasonalityModule Is Nothing Then
            goGlobals.goSeasonalityModule = New CSeasonalityTool
            ' Initialize runs once, right after construction and before the first ShowUI; the
            ' instance is not initialized again on later calls.
            goGlobals.goSeasonalityModule.Initialize(0, True)
        End If
        ' ShowUI runs on every call, whether the tool was just created or already existed; it is
        ' always passed three empty strings and the stock symbol type, so no symbol from the
        ' toolbar reaches it.
        goGlobals.goSeasonalityModule.ShowUI("", "", "", enuSymbolType.enuSymbolTypeStock)
    End Sub

    ''' <summary>
    ''' From here to the end each member has an empty body that only fulfils INSToolbarExecute:
    ''' nothing is read, stored or raised, so calling one any number of times leaves the program
    ''' unchanged.
    ''' </summary>
    Public Sub AdvanceDate() Implements INSToolbarExecute.AdvanceDate
    End Sub
    Public Sub BrokerageEnterLong() Implements INSToolbarExecute.BrokerageEnterLong
    End Sub
    Public Sub BrokerageEnterShort() Implements INSToolbarExecute.BrokerageEnterShort
    End Sub
    Public Sub BrokerageClosePosition() Implements INSToolbarExecute.BrokerageClosePosition
    End Sub
    Public Sub BrokerageViewNotifications() Implements INSToolbarExecute.BrokerageViewNotifications
    End Sub
    Public Sub BrokerageViewPortfolio() Implements INSToolbarExecute.BrokerageViewPortfolio
    End Sub
    Public Sub BrokerageViewAlerts() Implements INSToolbarExecute.BrokerageViewAlerts
    End Sub
    ''' <summary>
    ''' sBroker is accepted but never read, so a Nothing or empty name has the same effect as a real
    ''' one.
    ''' </summary>
    Public Sub BrokerageSelectBroker(ByVal sBroker As String) Implements INSToolbarExecute.BrokerageSelectBroker
    End Sub
    Public Sub ChartBookNewTab(ByVal sCaption As String) Implements INSToolbarExecute.ChartBookNewTab
    End Sub
    Public Sub ChartbookCurrentTab(ByVal nTab As Integer) Implements INSToolbarExecute.ChartbookCurrentTab
    End Sub
    Public Sub ChartBookInsertTab() Implements INSToolbarExecute.ChartBookInsertTab
    End Sub
    Public Sub ChartBookLabelTab() Implements INSToolbarExecute.ChartBookLabelTab
    End Sub
    Public Sub ChartBookPrint() Implements INSToolbarExecute.ChartBookPrint
    End Sub
    Public Sub ChartBookRemoveTab() Implements INSToolbarExecute.ChartBookRemoveTab
    End Sub
    Public Sub ChartBookReset() Implements INSToolbarExecute.ChartBookReset
    End Sub
    ''' <summary>
    ''' nTBO and bLastBar are not read, so no range is enforced on the bar index.
    ''' </summary>
    Public Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal bLastBar As Boolean) Implements INSToolbarExecute.ChartDateSetTBO
    End Sub
    ''' <summary>
    ''' The date and the three bar bounds are ignored; nothing here checks that nCurrentTBO lies
    ''' between nMinTBO and nMaxTBO.
    ''' </summary>
    Public Sub ChartDateSetDate(ByVal dDate As Date, ByVal nCurrentTBO As Integer, ByVal nMinTBO As Integer, ByVal nMaxTBO As Integer) Implements INSToolbarExecute.ChartDateSetDate
    End Sub
    Public Sub ChartMonths(ByVal nMonths As Integer) Implements INSToolbarExecute.ChartMonths
    End Sub
    Public Sub ChartPeriodsSetPeriods(ByVal nPeriods As Integer) Implements INSToolbarExecute.ChartPeriodsSetPeriods
    End Sub
    Public Sub DrawCommand(ByVal nCommand As ObroVia.enuDrawCommand) Implements INSToolbarExecute.DrawCommand
    End Sub
    Public Sub FastCharting(ByVal bChartFast As Boolean) Implements INSToolbarExecute.FastCharting
    End Sub
    Public Sub FOLIOfnDisplay() Implements INSToolbarExecute.FOLIOfnDisplay
    End Sub
    Public Sub PatternsEdit() Implements INSToolbarExecute.PatternsEdit
    End Sub
    Public Sub PatternsSetPower(ByVal nPower As ObroVia.enuPatternPower) Implements INSToolbarExecute.PatternsSetPower
    End Sub
    ''' <summary>
    ''' nCompression is a Short, so callers must fit it in that range, but the value is not used
    ''' beyond the call.
    ''' </summary>
    Public Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As ObroVia.enuPeriodicity, ByVal nCompression As Short) Implements INSToolbarExecute.PeriodicitySetPeriodicityCompression
    End Sub
    Public Sub QuickChartChartSymbol(ByVal sSymbol As String) Implements INSToolbarExecute.QuickChartChartSymbol
    End Sub
    Public Sub RemoteChangeMode(ByVal nMode As ObroVia.enuMode) Implements INSToolbarExecute.RemoteChangeMode
    End Sub
    Public Sub StrategiesEditStrategy(ByVal sStrategy As String) Implements INSToolbarExecute.StrategiesEditStrategy
    End Sub
    Public Sub StrategiesSwitchStrategy(ByVal sStrategy As String) Implements INSToolbarExecute.StrategiesSwitchStrategy
    End Sub
    ''' <summary>
    ''' Unlike the Mode menu's handlers in mdiMain, this entry cancels no process and requests no
    ''' mode change.
    ''' </summary>
    Public Sub SwitchMode(ByVal nMode As ObroVia.enuMode) Implements INSToolbarExecute.SwitchMode
    End Sub
    Public Sub ViewChartOptions() Implements INSToolbarExecute.ViewChartOptions
    End Sub
    Public Sub ViewFocuslist() Implements INSToolbarExecute.ViewFocuslist
    End Sub
    Public Sub ViewToDo() Implements INSToolbarExecute.ViewToDo
    End Sub
    Public Sub ViewFulcrumList() Implements INSToolbarExecute.ViewFulcrumList
    End Sub
    Public Sub WindowsTile(ByVal nTile As Integer) Implements INSToolbarExecute.WindowsTile
    End Sub
    Public Sub WindowsTileAuto(ByVal bLock As Boolean) Implements INSToolbarExecute.WindowsTileAuto
    End Sub
    ''' <summary>
    ''' sImgpath is not read, so no file is opened or written, whatever path is passed.
    ''' </summary>
    Public Sub ScreenCaptureFrom(ByVal sImgpath As String) Implements INSToolbarExecute.ScreenCaptureFrom
    End Sub

End Class
