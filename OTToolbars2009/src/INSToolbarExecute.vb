' Declares the commands that the toolbar controls send to the host application: brokerage, chart
' book, chart date and period, drawing, patterns, periodicity, strategy, mode and window commands.
' Each one is a Sub, so the host returns nothing. modMain keeps an implementation in
' goToolbarExecute, and the interface is exposed to COM under the fixed Guid below.
Imports System.Runtime.InteropServices

''' <summary>
''' COM clients bind to this Guid and to the member order, so changing the Guid or reordering
''' members breaks existing callers.
''' </summary>
<Guid("A01FFA6C-698B-4825-8647-9E5252F6F904")> Public Interface INSToolbarExecute

    Sub AdvanceDate()

    Sub BrokerageEnterLong()
    Sub BrokerageEnterShort()
    Sub BrokerageClosePosition()
    Sub BrokerageViewNotifications()
    Sub BrokerageViewPortfolio()
    Sub BrokerageViewAlerts()

    Sub BrokerageSelectBroker(ByVal sBroker As String)

    Sub ChartBookNewTab(ByVal sCaption As String)
    Sub ChartbookCurrentTab(ByVal nTab As Integer)
    Sub ChartBookInsertTab()
    Sub ChartBookLabelTab()
    Sub ChartBookPrint()
    Sub ChartBookRemoveTab()
    Sub ChartBookReset()

    Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal bLastBar As Boolean)
    ''' <summary>
    ''' The date comes with the current, minimum and maximum TBO values, while ChartDateSetTBO takes
    ''' one TBO and a last-bar flag.
    ''' </summary>
    Sub ChartDateSetDate(ByVal dDate As Date, ByVal nCurrentTBO As Integer, ByVal nMinTBO As Integer, ByVal nMaxTBO As Integer)

    Sub ChartMonths(ByVal nMonths As Integer)
    Sub ChartPeriodsSetPeriods(ByVal nPeriods As Integer)

    Sub DrawCommand(ByVal nCommand As ObroVia.enuDrawCommand)

    Sub FastCharting(ByVal bChartFast As Boolean)

    Sub FOLIOfnDisplay()

    Sub PatternsEdit()
    Sub PatternsSetPower(ByVal nPower As ObroVia.enuPatternPower)

    Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As ObroVia.enuPeriodicity, ByVal nCompression As Short)
    Sub QuickChartChartSymbol(ByVal sSymbol As String)
    Sub RemoteChangeMode(ByVal nMode As ObroVia.enuMode)
    Sub SeasonalityDisplay()

    Sub StrategiesEditStrategy(ByVal sStrategy As String)
    Sub StrategiesSwitchStrategy(ByVal sStrategy As String)

    Sub SwitchMode(ByVal nMode As ObroVia.enuMode)

    Sub ViewChartOptions()
    Sub ViewFocuslist()
    Sub ViewToDo()
    Sub ViewFulcrumList()
    Sub WindowsTile(ByVal nTile As Integer)
    Sub WindowsTileAuto(ByVal bLock As Boolean)
    Sub ScreenCaptureFrom(ByVal sImgpath As String)
End Interface
