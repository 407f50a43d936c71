' Gathers application-wide operations behind one COM interface. These cover mode, profile and
' customer details, SDK collections, chart refresh and replacement, graphs, trendline alerts and
' fulcrums, time-zone date conversion, and broker and trade-processor settings. Because the
' interface inherits IDisposable and six notify interfaces, any implementation must also handle
' broker, order, position, order-notification, alert and fulcrum events and provide Dispose. Some
' calls form pairs whose arguments line up: GetDataReference with FreeDataReference, and
' SubscribeAnalyzeNotification with UnSubscribeAnalyzeNotification through the handle string.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("5EB9CF80-F195-44B7-A91D-C1AE12896490")> Public Interface IOTUtility

    Inherits System.IDisposable
    Inherits ObroVia.IBrokerEventsNotify, ObroVia.IOrderEventsNotify, ObroVia.IPositionEventsNotify, ObroVia.IOrderNotificationEventsNotify, ObroVia.IAlertNotify, ObroVia.IFulcrumNotify
        ''' <summary>
        ''' This enum is nested in the interface, so outside code names it
        ''' IOTUtility.enuSDKCollectionType. Its values start at 1, so an unset variable of this
        ''' type holds 0, which has no name.
        ''' </summary>
        <Guid("F81F258F-7570-400D-A950-37B2CC961CD3")> Enum enuSDKCollectionType
            enuIndicators = 1
            enuStops = 2
            enuSystems = 3
        End Enum

    ReadOnly Property Mode() As enuMode

    ReadOnly Property ActiveChartHandle() As Integer

    ReadOnly Property ProUser() As Boolean

    ReadOnly Property CustNum() As Integer

    ReadOnly Property ProfileName() As String

    ''' <summary>
    ''' The non-generic SortedList keeps entries ordered by key, and callers cast keys and values
    ''' themselves.
    ''' </summary>
    Function GetSDKCollection(ByVal nType As enuSDKCollectionType) As SortedList

    Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Sub RefreshCharts()

    Function CreateStop(ByVal sProgID As String) As CStopBase

    Function IndicatorLib() As CIndicatorLibBase

    ''' <summary>
    ''' Keep both the returned IOTRTData and the oDataNotify passed in, because FreeDataReference
    ''' takes exactly that pair.
    ''' </summary>
    Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify) As IOTRTData

    Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oDataNotify As IOTDataNotify)

    ''' <summary>
    ''' sHandle is ByRef, so the handle comes back to the caller and is later passed by value to
    ''' UnSubscribeAnalyzeNotification.
    ''' </summary>
    Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByRef sHandle As String)

    Sub UnSubscribeAnalyzeNotification(ByVal sHandle As String)

    ''' <summary>
    ''' The INSSymbol comes back ByRef beside a Boolean result, so check the result before using
    ''' oSymbol.
    ''' </summary>
    Function GetSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByRef oSymbol As INSSymbol) As Boolean

    Function AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean

    Function ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean

    Function DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean

    ''' <summary>
    ''' Add, change and delete identify a chart by symbol, country, exchange, symbol type,
    ''' periodicity and compression and pass an IOTGraph. GetGraph instead picks a graph by
    ''' enuGraphType and nTag.
    ''' </summary>
    Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nTag As Integer) As IOTGraph

    Function GetMarketDate(ByVal oTP As INSTradePeriodPC) As Date

    ''' <summary>
    ''' Both values come back ByRef. PeriodicityCompression takes the same pair by value.
    ''' </summary>
    Sub GetCurrentPC(ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short)

    Sub EnableTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bEnable As Boolean, ByVal nAlertLine As Short)

    Sub RemoveTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bRemoveChart As Boolean)

    Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer)

    ''' <summary>
    ''' Fills parallel periodicity and compression arrays ByRef and returns a Long, a 64-bit type,
    ''' unlike the Integer counts used elsewhere in these interfaces.
    ''' </summary>
    Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Long

    Sub SetBroker(ByVal sBroker As String)

    Function SimMode() As Boolean

    Sub RefreshRowFL(ByVal sSymbol As String)

    Function EnsureSymbolInFL(ByVal oSymbol As INSSymbol) As Boolean

    Sub ReplaceChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Sub MainWindowDetails(ByRef oWindow As IWindowInfo)

    Sub MainChartDetails(ByRef oWindow As IWindowInfo)

    Sub NotificationsAlert(ByVal bEnable As Boolean)

    Sub PerformNirvanaSubCheck()

    Sub RefreshBrokerList()

    Function ResetOpenPositions() As Boolean

    Sub SetFLPositionValue(ByVal oPosition As IPosition)

    ''' <summary>
    ''' Takes source and target zones plus a bUseDST flag, while DateToUniversalTime takes only the
    ''' source zone.
    ''' </summary>
    Function ConvertDate(ByVal dDate As Date, ByVal nTZFrom As enuNSTimeZone, ByVal nTZTo As enuNSTimeZone, ByVal bUseDST As Boolean) As Date

    Sub RelayBrokerConnection(ByVal bConnection As Boolean)

    Function DoBrokerageAgreementCheck() As Boolean

    ''' <summary>
    ''' Get and Set are keyed by the same broker, account and bTradeCollector triple, and Set adds
    ''' the bSend value.
    ''' </summary>
    Function GetSendTradesToTradeProcessor(ByVal sBroker As String, ByVal sAccountName As String, ByVal bTradeCollector As Boolean) As Boolean

    ReadOnly Property TradeProcessorServerEnabled() As Boolean

    Sub SetSendTradesToTradeProcessor(ByVal sBroker As String, ByVal sAccountName As String, ByVal bTradeCollector As Boolean, ByVal bSend As Boolean)

    ''' <summary>
    ''' All three values come back ByRef, matching the three by-value arguments of
    ''' SetTradeProcessorURL.
    ''' </summary>
    Sub GetTradeProcessorURL(ByRef sURI As String, ByRef nPort As Integer, ByRef nSendTimeout As Integer)

    Sub SetTradeProcessorURL(ByVal sURI As String, ByVal nPort As Integer, ByVal nSendTimeout As Integer)

    Function DateToUniversalTime(ByVal dDate As Date, ByVal nTZFrom As enuNSTimeZone) As Date

    ''' <summary>
    ''' Signal date, entry date, advisor number, closest stop name and level all come back ByRef, so
    ''' read them after checking the Boolean result.
    ''' </summary>
    Function CurrentOrderDetails(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef dSignalDate As Date, ByRef dEntryDate As Date, ByRef nAdvisor As Integer, ByRef sClosestStop As String, ByRef fClosestStopLevel As Single) As Boolean

End Interface
