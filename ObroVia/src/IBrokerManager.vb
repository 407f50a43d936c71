' Declares the top-level broker coordinator. Initialize receives the signal watch, the data
' provider manager, notify sinks for alerts, fulcrums, orders, positions, order notifications and
' broker events, and a customer number. The manager exposes the broker clients, a default broker
' and several sub-managers, and also offers reports, settings, portfolio import and simulation
' queries. Chart order entry is keyed by sChartID: DrawIntoBuffers, DrawBuffers, the three mouse
' methods, ChevronAreaWidth and DestroyPlot all take that id.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("F22A634E-C000-4665-8FC1-3BD7A5D85024")> _
Public Interface IBrokerManager
    Inherits IDisposable

#Region "Methods"

    ''' <summary>
    ''' Takes every notify sink in one call, together with the signal watch and the data provider
    ''' manager.
    ''' </summary>
    Sub Initialize(ByVal oSignalWatch As IOTSignalWatch, _
                   ByVal oDPManager As IOTDPMgr, _
                   ByVal oOTAlertNotify As IAlertNotify, _
                   ByVal oOTFulcrumNotify As IFulcrumNotify, _
                   ByVal oOTOrderNotify As IOrderEventsNotify, _
                   ByVal oOTPositionNotify As IPositionEventsNotify, _
                   ByVal oOTOrderNotificationNotify As IOrderNotificationEventsNotify, _
                   ByVal oOTBrokerNotify As IBrokerEventsNotify, _
                   ByVal nCustNum As Integer)

    ''' <summary>
    ''' Fills the ByRef array with broker names and returns a count.
    ''' </summary>
    Function BrokerList(ByRef asBrokers() As String) As Integer
    ''' <summary>
    ''' Takes its own IOTDPMgr even though Initialize already received one. The date range and the
    ''' bShortTerm and bPrint flags are passed as plain arguments.
    ''' </summary>
    Function GenerateReport(ByVal oDPMgr As IOTDPMgr, _
                            ByVal nReportType As enuReportTypes, _
                            ByVal sAccountName As String, _
                            ByVal dBeginDate As Date, _
                            ByVal dEndDate As Date, _
                            ByVal bShortTerm As Boolean, _
                            ByVal bPrint As Boolean) As Boolean

    Function EditSettings() As Boolean
    Sub EditEliteTraderSettings()
    Sub EditTradeProcessorSettingsClient()
    Sub EditTradeProcessorSettingsServer()
    ''' <summary>
    ''' Reports a Boolean with a message in sError.
    ''' </summary>
    Function SetDefaultBroker(ByVal sBroker As String, ByRef sError As String) As Boolean

    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Sub SynchOpenPositions()
    Sub Shutdown()
    Sub ReInitSecurity()
    ''' <summary>
    ''' Has the same two-path signature as IAlertManager.ImportAlerts.
    ''' </summary>
    Sub ImportPortfolio(ByVal sPortfolioDBPath As String, _
                        ByVal sOTDBPath As String)
    Sub UpdatePortfolio()
    Sub ShowNotifications()
    ''' <summary>
    ''' Both simulation queries fill a ByRef array and return a count.
    ''' </summary>
    Function GetSimulationAccounts(ByRef asAccountNames() As String) As Integer
    Function GetSimulationOrdersFromPortfolio(ByVal sAccountName As String, _
                                              ByRef aoOrders() As CEquityOrder) As Integer

    '*** Order entry
    Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String)
    ''' <summary>
    ''' Takes only the chart id, while DrawIntoBuffers also took the data provider and plot.
    ''' </summary>
    Sub DrawBuffers(ByVal sChartID As String)
    Sub DestroyPlot(ByVal sChartID As String)
    ''' <summary>
    ''' All three mouse handlers take the button, key state, pointer position, origin, size and
    ''' chart id, and return a Boolean.
    ''' </summary>
    Function MouseMove(ByVal nButton As enuMouseButtons, _
                       ByVal Shift As enuKeyMasks, _
                       ByVal fX As Single, _
                       ByVal fY As Single, _
                       ByVal fOri_X As Single, _
                       ByVal fOri_Y As Single, _
                       ByVal fWidth As Single, _
                       ByVal fHeight As Single, _
                       ByVal sChartID As String) As Boolean

    Function MouseDown(ByVal nButton As enuMouseButtons, _
                       ByVal Shift As enuKeyMasks, _
                       ByVal fX As Single, _
                       ByVal fY As Single, _
                       ByVal fOri_X As Single, _
                       ByVal fOri_Y As Single, _
                       ByVal fWidth As Single, _
                       ByVal fHeight As Single, _
                       ByVal sChartID As String) As Boolean

    Function MouseUp(ByVal Button As enuMouseButtons, _
                     ByVal Shift As enuKeyMasks, _
                     ByVal fX As Single, _
                     ByVal fY As Single, _
                     ByVal fOri_X As Single, _
                     ByVal fOri_Y As Single, _
                     ByVal fWidth As Single, _
                     ByVal fHeight As Single, _
                     ByVal sChartID As String) As Boolean

    ''' <summary>
    ''' Returns an Integer width for the given chart, picture and data provider.
    ''' </summary>
    Function ChevronAreaWidth(ByVal sChartID As String, _
                              ByVal oPicture As IOTPicture, _
                              ByVal oDP As CNSDPBase) As Integer

#End Region

#Region "Properties"

    ''' <summary>
    ''' Exposes the broker clients, the default broker, and separate global and non-global
    ''' trade-plan managers.
    ''' </summary>
    ReadOnly Property BrokerClients As IBrokerClientCollection
    ReadOnly Property DefaultBroker As IBrokerClient
    ReadOnly Property GlobalTradePlanManager As ITradePlanManager
    ReadOnly Property GlobalFulcrumManager As IFulcrumManager
    ReadOnly Property TradePlanManager As ITradePlanManager
    ReadOnly Property AlertManager As IAlertManager
    ReadOnly Property AnalyzeManager As IAnalyzeManager
    ReadOnly Property DataManager As IDataManager
    ReadOnly Property GameControl As IGameControl
    ReadOnly Property LabControl As ILabControl
    ReadOnly Property OTUtility As IOTUtility
    ''' <summary>
    ''' Typed as Object, so Option Strict callers must cast it before using any members.
    ''' </summary>
    ReadOnly Property BrokerageDB As Object
    ReadOnly Property PortfolioDateUpdated As Date

#End Region

End Interface
