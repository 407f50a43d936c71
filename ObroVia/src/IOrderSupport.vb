' Describes what a brokerage connection can handle, as two separate registries. Accounts are keyed
' by name and carry five Double figures. Order types are keyed by IOrder.enuOrderType and carry
' the allowed actions, routes and time-in-force values plus a time-trigger flag. Entries are added
' and removed by key, read by key or by index, and listed through ByRef array fills that return an
' Integer, with the Num properties giving the range for the index-based getters. Default route,
' paper, all-or-none and leverage settings apply to the whole object.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("D1804636-157B-42AC-A40B-DC71729642A2")>
Public Interface IOrderSupport
#Region "Enumerations"
#End Region

#Region "Methods"
    Sub AddAccountSupport(ByVal sAccountName As String, ByVal dMargin As Double, ByVal dCurrentEquity As Double, ByVal dCurrentBuyingPower As Double, ByVal dStartingBalance As Double, ByVal dAllocated As Double)

    Sub RemoveAccountSupport(ByVal sAccountName As String)

    Function GetAccountName(ByVal nIndex As Integer) As String

    ''' <summary>
    ''' The array is ByRef so the implementation can replace it outright; the Integer result goes
    ''' with the filled array.
    ''' </summary>
    Function GetAccountNames(ByRef asAccountNames() As String) As Integer

    Sub GetAccountSupport(ByVal sAccountName As String, ByRef dMargin As Double, ByRef dCurrentEquity As Double, ByRef dCurrentBuyingPower As Double, ByRef dStartingBalance As Double, ByRef dAllocated As Double)

    ''' <summary>
    ''' Same five outputs as GetAccountSupport, but the account is chosen by position, which pairs
    ''' with GetAccountName and NumSupportedAccounts.
    ''' </summary>
    Sub GetAccountSupportByIndex(ByVal nIndex As Integer, ByRef dMargin As Double, ByRef dCurrentEquity As Double, ByRef dCurrentBuyingPower As Double, ByRef dStartingBalance As Double, ByRef dAllocated As Double)

    Function IsAccountSupported(ByVal sAccountName As String) As Boolean

    ''' <summary>
    ''' Actions, routes and TIFs are stored against one order type; the IsOrder...Supported queries
    ''' below all take the order type first, so allowances are checked per order type rather than
    ''' globally.
    ''' </summary>
    Sub AddOrderTypeSupport(ByVal nOrderType As IOrder.enuOrderType, ByVal anOrderActions() As IOrder.enuOrderAction, ByVal asOrderRoutes() As String, ByVal anOrderTIFs() As IOrder.enuTimeInForce, ByVal bAllowTimeTrigger As Boolean)

    Sub RemoveOrderTypeSupport(ByVal nOrderType As IOrder.enuOrderType)

    Function IsOrderTypeSupported(ByVal nOrderType As IOrder.enuOrderType) As Boolean

    Function IsOrderActionSupported(ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderAction As IOrder.enuOrderAction) As Boolean

    Function IsOrderRouteSupported(ByVal nOrderType As IOrder.enuOrderType, ByVal sOrderRoute As String) As Boolean

    Function IsOrderTIFSupported(ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderTIF As IOrder.enuTimeInForce) As Boolean

    Function IsTimeTriggerSupported(ByVal nOrderType As IOrder.enuOrderType) As Boolean

    Function GetOrderType(ByVal nIndex As Integer) As IOrder.enuOrderType

    Function GetOrderTypes(ByRef anOrderTypes() As IOrder.enuOrderType) As Integer

    Sub GetOrderTypeSupport(ByVal nOrderType As IOrder.enuOrderType, ByRef anOrderActions() As IOrder.enuOrderAction, ByRef asOrderRoutes() As String, ByRef anOrderTIFs() As IOrder.enuTimeInForce, ByRef bAllowTimeTrigger As Boolean)

    Sub GetOrderTypeSupportByIndex(ByVal nIndex As Integer, ByRef anOrderActions() As IOrder.enuOrderAction, ByRef asOrderRoutes() As String, ByRef anOrderTIFs() As IOrder.enuTimeInForce, ByRef bAllowTimeTrigger As Boolean)

#End Region

#Region "Properties"
    ReadOnly Property NumSupportedAccounts() As Integer

    ReadOnly Property NumSupportedOrderTypes() As Integer

    Property DefaultRoute() As String

    Property PaperBased() As Boolean

    Property AllorNone() As Boolean

    Property MaxLeverage() As Single

#End Region

End Interface
