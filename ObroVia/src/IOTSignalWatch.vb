Option Strict Off
Option Explicit On

''' <summary>
''' The main program as its plug-ins see it.
''' </summary>
Public Interface IOTSignalWatch

    ''' <summary>
    ''' Mode, Periodicity, Compression and ProfileName are read-only here, so a plug-in can only
    ''' read the program's state through them and must change the time frame through
    ''' PeriodicityCompression.
    ''' </summary>
    ReadOnly Property Mode() As enuMode

    ReadOnly Property Periodicity() As enuPeriodicity

    ''' <summary>
    ''' Periodicity and Compression together name a time frame, the same pair that
    ''' PeriodicityCompression, LoadedPCs and the graph methods take.
    ''' </summary>
    ReadOnly Property Compression() As Short

    ReadOnly Property ProfileName() As String

    ''' <summary>
    ''' The profile name a SimLog (lab) session works under.
    ''' </summary>
    ReadOnly Property NewLabProfileName() As String

    ReadOnly Property IndicatorLib() As CIndicatorLibBase

    ReadOnly Property TimeZoneMgr() As INSTimeZoneMgr

    ''' <summary>
    ''' Fills the paired arrays with the stops' names and ProgIDs and returns how many there are.
    ''' </summary>
    Function GetAllStops(ByRef asNames() As String, ByRef asProgIDs() As String) As Integer

    ''' <summary>
    ''' The returned INSPlottable has its own Dispose, which its holder calls when done with it.
    ''' </summary>
    Function CreatePlottable(ByVal sProgID As String) As INSPlottable

    Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Sub RefreshCharts()

    Sub ReplaceChart(ByVal sSymbol As String)

    ''' <summary>
    ''' Takes the same periodicity and compression pair that the Periodicity and Compression
    ''' properties report.
    ''' </summary>
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    ''' <summary>
    ''' The paired periodicities and compressions loaded now; returns their count.
    ''' </summary>
    Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Integer

    ''' <summary>
    ''' The returned real-time source is later handed back to FreeDataReference together with the
    ''' same oDataNotify listener, so the listener must be kept until then.
    ''' </summary>
    Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify) As IOTRTData

    Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oDataNotify As IOTDataNotify)

    ''' <summary>
    ''' Each Subscribe call hands back the handle that its UnSubscribe call takes.
    ''' </summary>
    Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByRef sHandle As String)

    Sub UnSubscribeAnalyzeNotification(ByVal sHandle As String)

    ''' <summary>
    ''' The alert, order, broker and position subscriptions below follow the same handle pairing as
    ''' analyze notifications: keep each sHandle filled through ByRef for the matching UnSubscribe
    ''' call.
    ''' </summary>
    Sub SubscribeAlertNotification(ByVal oNotify As IAlertNotify, ByRef sHandle As String)

    Sub UnSubscribeAlertNotification(ByVal sHandle As String)

    Sub SubscribeOrderNotification(ByVal oNotify As IOrderEventsNotify, ByRef sHandle As String)

    Sub UnSubscribeOrderNotification(ByVal sHandle As String)

    Sub SubscribeBrokerNotification(ByVal oNotify As IBrokerEventsNotify, ByRef sHandle As String)

    Sub UnSubscribeBrokerNotification(ByVal sHandle As String)

    Sub SubscribePositionNotification(ByVal oNotify As IPositionEventsNotify, ByRef sHandle As String)

    Sub UnSubscribePositionNotification(ByVal sHandle As String)

    ''' <summary>
    ''' Nothing when the symbol is not known.
    ''' </summary>
    Function GetSymbol(ByVal sSymbol As String, ByVal sCountry As String) As INSSymbol

    ''' <summary>
    ''' Adds the symbol to the focus list.
    ''' </summary>
    Function AddSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

    Sub RefreshRowFL(ByVal sSymbol As String)

    ''' <summary>
    ''' AddGraph, ChangeGraph and DeleteGraph all key a graph by symbol, country, exchange, symbol
    ''' type, periodicity and compression, and report their outcome as a Boolean.
    ''' </summary>
    Function AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean

    Function ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean

    Function DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean

    ''' <summary>
    ''' Looks a graph up by the same six-part key, narrowed further by graph type and nTag.
    ''' </summary>
    Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nTag As Integer) As IOTGraph

    Function GetMarketDate(ByVal oTP As INSTradePeriodPC) As Date

    ''' <summary>
    ''' A trendline alert is identified by nAlertID within its symbol's key; RemoveTrendlineAlert
    ''' takes the same identification.
    ''' </summary>
    Sub EnableTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bEnable As Boolean, ByVal nAlertLine As Short)

    ''' <summary>
    ''' Unlike EnableTrendlineAlert, this takes no nAlertLine, and bRemoveChart decides whether the
    ''' chart is affected as well.
    ''' </summary>
    Sub RemoveTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bRemoveChart As Boolean)

    ''' <summary>
    ''' A fulcrum is identified the same way as a trendline alert, by symbol key plus an integer ID.
    ''' </summary>
    Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer)

    Sub SetBroker(ByVal sBroker As String)

    Sub NotificationsAlert(ByVal bEnable As Boolean)

    Sub PerformNirvanaSubCheck()

    Sub RefreshBrokerList()

    Sub BrokerReconnected()

    Sub BrokerDisconnected()

    Function DoBrokerageAgreementCheck() As Boolean

    Function ResetOpenPositions() As Boolean

    ''' <summary>
    ''' Both window-details methods fill a caller-supplied IWindowInfo through ByRef rather than
    ''' returning one.
    ''' </summary>
    Sub MainWindowDetails(ByRef oWindow As IWindowInfo)

    ''' <summary>
    ''' Takes the same IWindowInfo argument as MainWindowDetails.
    ''' </summary>
    Sub MainChartDetails(ByRef oWindow As IWindowInfo)

    ''' <summary>
    ''' Signal date, entry date, advisor and closest stop come back through the ByRef arguments.
    ''' </summary>
    Function CurrentOrderDetails(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef dSignalDate As Date, ByRef dEntryDate As Date, ByRef nAdvisor As Integer, ByRef sClosestStop As String, ByRef fClosestStopLevel As Single) As Boolean

End Interface
