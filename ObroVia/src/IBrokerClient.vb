' Declares the contract for one broker connection. It covers connecting, order placement and
' cancellation, closing positions, account upkeep, event subscriptions, quote subscriptions and
' trade-plan checks. Most calls that change state return a Boolean and put a message in a ByRef
' sError. Each Advise method writes a handle that the matching Unadvise method takes back, so
' callers must keep that handle. The read-only properties echo the Connect settings and expose the
' account, order, position, route and trade-plan collections.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("F3E905FE-5542-443F-AAAE-35C2009B93F5")> _
Public Interface IBrokerClient
    Inherits IDisposable

#Region "Structures"

    ''' <summary>
    ''' Carries every order field in one structure that PlaceOrder and ReplaceOrder take by value,
    ''' so the implementation receives a copy.
    ''' </summary>
    <Guid("6D4173F5-3EE6-4008-AFCC-2A78CF588C3E")> _
    Structure TypePlaceOrderDetails
        Dim sSymbol As String
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim nOrderAction As IOrder.enuOrderAction
        Dim nOrderType As IOrder.enuOrderType
        Dim nOrderTIF As IOrder.enuTimeInForce
        Dim sOrderRoute As String
        Dim fQuantity As Single
        Dim nShowQuantity As Integer
        Dim dStopPrice As Double
        Dim dLimitPrice As Double
        Dim dDiscPrice As Double
        Dim dUpperThresh As Double
        Dim dLowerThresh As Double
        Dim dTrailOffset As Double
        Dim dLastPrice As Double
        ''' <summary>
        ''' bTimeTrigger sits beside dTriggerTime, which holds the trigger time.
        ''' </summary>
        Dim bTimeTrigger As Boolean
        Dim bAllorNone As Boolean
        Dim dTriggerTime As Date
        Dim sAccountName As String
        ''' <summary>
        ''' sAccountName names the target account, and bStopLoss is a flag stored with the order.
        ''' </summary>
        Dim bStopLoss As Boolean
    End Structure

#End Region

#Region "Methods"

    '*** Connectivity
    Function Connect(ByVal sUserID As String, _
                     ByVal sPassword As String, _
                     ByVal sBrokerName As String, _
                     ByVal sHost As String, _
                     ByVal nPort As Integer, _
                     ByVal nClientID As Integer, _
                     ByVal nTimeout As Integer, _
                     ByVal fMaxLeverage As Single, _
                     ByVal sForexSpotCode As String, _
                     ByVal sForexContributor As String, _
                     ByRef sError As String) As Boolean

    ''' <summary>
    ''' Closes what Connect opened and reports the result as a Boolean.
    ''' </summary>
    Function Disconnect() As Boolean

    '*** Broker Ui
    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    ''' <summary>
    ''' Returns a Boolean, unlike the Show methods above it.
    ''' </summary>
    Function EditSettings() As Boolean
    ''' <summary>
    ''' Returns the order support object for the given symbol type.
    ''' </summary>
    Function OrderSupport(ByVal nSymbolType As enuSymbolType) As IOrderSupport

    '*** Order
    Function PlaceOrder(ByVal tOrderDetails As TypePlaceOrderDetails, _
                        ByRef sOrderToken As String) As Boolean
    ''' <summary>
    ''' Takes an order number, whereas PlaceOrder hands back a token ByRef. It also takes the full
    ''' details structure again, not just the fields that changed.
    ''' </summary>
    Function ReplaceOrder(ByVal sOrderNumber As String, _
                          ByVal tOrderDetails As TypePlaceOrderDetails, _
                          ByRef sError As String) As Boolean
    Function CancelOrder(ByVal sOrderNumber As String, _
                         ByRef sError As String) As Boolean

    ''' <summary>
    ''' Scoped to one account and one symbol, identified by the same four parts used elsewhere in
    ''' this interface.
    ''' </summary>
    Function CancelAllOrders(ByVal sAccountName As String, _
                             ByVal sSymbol As String, _
                             ByVal sCountry As String, _
                             ByVal sExchange As String, _
                             ByVal nSymbolType As enuSymbolType, _
                             ByRef sError As String) As Boolean

    ''' <summary>
    ''' Widens the cancellation from one symbol to the whole account.
    ''' </summary>
    Function CancelAllOrdersInAccount(ByVal sAccountName As String, _
                                      ByRef sError As String) As Boolean

    '*** Positions
    Function ClosePosition(ByVal sAccountName As String, _
                           ByVal sSymbol As String, _
                           ByVal sCountry As String, _
                           ByVal sExchange As String, _
                           ByVal nSymbolType As enuSymbolType, _
                           ByVal bConfirmValues As Boolean, _
                           ByRef sError As String) As Boolean

    ''' <summary>
    ''' Widens closing from one symbol to the whole account.
    ''' </summary>
    Function CloseAllPositionsInAccount(ByVal sAccountName As String, _
                                        ByRef sError As String) As Boolean


    ''' <summary>
    ''' These three take no account name, only a direction (long or short) or no filter at all.
    ''' </summary>
    Function CloseLongPositions(ByRef sError As String) As Boolean
    Function CloseShortPositions(ByRef sError As String) As Boolean
    Function CloseAllPositions(ByRef sError As String) As Boolean

    '*** Account
    Function AddAccount(ByVal sAccountName As String, _
                        ByVal sAccountNumber As String, _
                        ByVal dCash As Double, _
                        ByRef tCommissions As IAccount.TypeAccountCommission, _
                        ByVal dMargin As Double, _
                        ByVal bDefaultAccount As Boolean, _
                        ByRef sError As String) As Boolean

    ''' <summary>
    ''' Returns a Boolean with a message in sError, like DeleteAccount.
    ''' </summary>
    Function ResetAccount(ByVal sAccountName As String, _
                          ByRef sError As String) As Boolean

    ''' <summary>
    ''' Unlike the account methods around it, this one has no sError output and reports only a
    ''' Boolean.
    ''' </summary>
    Function SetDefaultAccount(ByVal sAccountName As String) As Boolean

    Function DeleteAccount(ByVal sAccountName As String, _
                           ByRef sError As String) As Boolean

    ''' <summary>
    ''' Takes no account name, only the ByRef sError.
    ''' </summary>
    Function DeleteAllAccounts(ByRef sError As String) As Boolean

    '*** Factory
    Sub CloseManagers()

    '*** Events
    Sub AdviseBrokerEvents(ByVal oNotify As IBrokerEventsNotify, _
                           ByRef sHandle As String)

    ''' <summary>
    ''' Takes the handle that AdviseBrokerEvents wrote back.
    ''' </summary>
    Sub UnadviseBrokerEvents(ByVal sHandle As String)

    ''' <summary>
    ''' The handle written to sHandle is what UnadviseAccountEvents needs later.
    ''' </summary>
    Sub AdviseAccountEvents(ByVal oNotify As IAccountEventsNotify, _
                            ByRef sHandle As String)

    Sub UnadviseAccountEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Each Advise/Unadvise pair works the same way: advise writes sHandle, and unadvise takes it
    ''' back.
    ''' </summary>
    Sub AdviseOrderEvents(ByVal oNotify As IOrderEventsNotify, _
                          ByRef sHandle As String)

    Sub UnadviseOrderEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Has the same handle contract as the other Advise methods.
    ''' </summary>
    Sub AdviseOrderNotificationEvents(ByVal oNotify As IOrderNotificationEventsNotify, _
                                      ByRef sHandle As String)

    Sub UnadviseOrderNotificationEvents(ByVal sHandle As String)


    ''' <summary>
    ''' Has the same handle contract as the other Advise methods.
    ''' </summary>
    Sub AdvisePositionEvents(ByVal oNotify As IPositionEventsNotify, _
                             ByRef sHandle As String)

    Sub UnadvisePositionEvents(ByVal sHandle As String)

    '*** Quotes
    Sub AdviseQuotes(ByVal sSymbol As String, _
                     ByVal sCountry As String, _
                     ByVal sExchange As String, _
                     ByVal nSymbolType As enuSymbolType, _
                     ByVal nQuoteService As IQuoteManager.enuQuoteService, _
                     ByVal oNotify As IQuoteEventsNotify)

    ''' <summary>
    ''' Quote subscriptions use no handle. Unsubscribing repeats the same six arguments given to
    ''' AdviseQuotes: symbol parts, quote service and listener.
    ''' </summary>
    Sub UnadviseQuotes(ByVal sSymbol As String, _
                       ByVal sCountry As String, _
                       ByVal sExchange As String, _
                       ByVal nSymbolType As enuSymbolType, _
                       ByVal nQuoteService As IQuoteManager.enuQuoteService, _
                       ByVal oNotify As IQuoteEventsNotify)

    ''' <summary>
    ''' Takes only the listener, with no symbol or service.
    ''' </summary>
    Sub UnadviseAllQuotes(ByVal oQuoteNotify As IQuoteEventsNotify)

    '*** Import / Update
    Sub ImportPortfolio(ByVal sDBPath As String)

    ''' <summary>
    ''' Has the same name as IBrokerManager.ShowNotifications.
    ''' </summary>
    Sub ShowNotifications()

    '*** Mode Support
    Function SupportedMode(ByVal nMode As enuMode) As Boolean


    '*** Open Notifications
    Sub AddOpenNotification(ByVal oNotification As IOrderNotification)
    ''' <summary>
    ''' Scoped by account and by the four symbol parts, like the single-symbol cancel and close
    ''' calls.
    ''' </summary>
    Sub ClearOpenNotifications(ByVal sAccountName As String, _
                               ByVal sSymbol As String, _
                               ByVal sCountry As String, _
                               ByVal sExchange As String, _
                               ByVal nSymbolType As enuSymbolType)

    '*** Trade Plan
    Function ValidateTradePlan(ByVal oTradePlan As ITradePlan, _
                               ByRef sError As String) As Boolean

    ''' <summary>
    ''' Takes one symbol plus periodicity and compression. ProcessEntirePortfolio takes only the
    ''' periodicity and compression.
    ''' </summary>
    Sub ProcessSymbolPortfolio(ByVal sSymbol As String, _
                               ByVal sCountry As String, _
                               ByVal sExchange As String, _
                               ByVal nSymbolType As enuSymbolType, _
                               ByVal nPeriodicity As enuPeriodicity, _
                               ByVal nCompression As Short)
    Sub ProcessEntirePortfolio(ByVal nPeriodicity As enuPeriodicity, _
                               ByVal nCompression As Short)


    '*** Can we close this position
    Function SafeToClosePosition(ByVal sSymbol As String, _
                                 ByVal sCountry As String, _
                                 ByVal sExchange As String, _
                                 ByVal nSymbolType As enuSymbolType, _
                                 ByVal nPeriodicity As enuPeriodicity, _
                                 ByVal nCompression As Short, _
                                 ByRef sError As String) As Boolean

    ''' <summary>
    ''' Takes the four symbol parts and returns a String.
    ''' </summary>
    Function GetBrokerSymbol(ByVal sSymbol As String, _
                             ByVal sCountry As String, _
                             ByVal sExchange As String, _
                             ByVal nSymbolType As enuSymbolType) As String

#End Region

#Region "Properties"

    ''' <summary>
    ''' Name and Broker are two separate read-only strings.
    ''' </summary>
    ReadOnly Property Name As String
    ReadOnly Property Broker As String
    ReadOnly Property PaperBased As Boolean
    ReadOnly Property Connected As Boolean
    ReadOnly Property DefaultAccount As IAccount
    ReadOnly Property DefaultRoute As IRoute
    ReadOnly Property AccountCollection As IAccountCollection
    ''' <summary>
    ''' Open and historical confirmations share IOrderCollection. Historical orders and positions
    ''' use history-list types instead.
    ''' </summary>
    ReadOnly Property OpenConfirmationCollection As IOrderCollection
    ReadOnly Property OpenOrderCollection As IOrderCollection
    ReadOnly Property HistConfirmationCollection As IOrderCollection
    ReadOnly Property HistOrderCollection As IOrderHistoryList
    ReadOnly Property OpenPositionCollection As IPositionCollection
    ReadOnly Property HistPositionCollection As IPositionHistoryList
    ReadOnly Property RouteCollection As IRouteCollection
    ReadOnly Property TradePlanManager As ITradePlanManager
    ReadOnly Property Country As String
    ''' <summary>
    ''' UserID, Password, Timeout, Host, Port and ClientID have the same names as Connect
    ''' parameters.
    ''' </summary>
    ReadOnly Property UserID As String
    ReadOnly Property Password As String
    ReadOnly Property Timeout As Integer
    ReadOnly Property Host As String
    ReadOnly Property Port As Integer
    ReadOnly Property ClientID As Integer
    ''' <summary>
    ''' UsesSeperateHost and UsesForexTranslation are read-only flags.
    ''' </summary>
    ReadOnly Property UsesSeperateHost As Boolean
    ReadOnly Property UsesForexTranslation As Boolean
    ''' <summary>
    ''' MaxLeverage, ForexSpotCode and ForexContributor share names with the matching Connect
    ''' parameters.
    ''' </summary>
    ReadOnly Property MaxLeverage As Single
    ReadOnly Property ForexSpotCode As String
    ReadOnly Property ForexContributor As String

#End Region

End Interface
