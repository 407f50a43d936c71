Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' What a broker supports: its accounts (margin, equity, buying power, balance, allocation) and
''' its order types, each with the actions, routes and times in force it takes.
''' </summary>
Public Class COrderSupport
    Implements IOrderSupport

    ''' <summary>
    ''' Holds an account's five figures exactly as given to AddAccountSupport.
    ''' </summary>
    Private Class CAccount
        Public dMargin, dCurrentEquity, dCurrentBuyingPower, dStartingBalance, dAllocated As Double
    End Class

    ''' <summary>
    ''' Stores the arrays by reference, not copies, so later changes to a caller's array show
    ''' through here and in GetOrderTypeSupport.
    ''' </summary>
    Private Class COrderType
        Public anActions() As IOrder.enuOrderAction
        Public asRoutes() As String
        Public anTIFs() As IOrder.enuTimeInForce
        Public bAllowTimeTrigger As Boolean
    End Class

    ''' <summary>
    ''' Names compare ordinally and ignore case, so "Main" and "MAIN" are one account; keys stay
    ''' sorted, so an account's index follows name order and shifts as accounts are added or
    ''' removed.
    ''' </summary>
    Private mcolAccounts As New SortedList(Of String, CAccount)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Order types stay sorted by enum value, which is the order that the index-based getters use.
    ''' </summary>
    Private mcolOrderTypes As New SortedList(Of IOrder.enuOrderType, COrderType)

    ''' <summary>
    ''' DefaultRoute is kept as given and is not checked against any order type's routes.
    ''' </summary>
    Public Property DefaultRoute() As String = "" Implements IOrderSupport.DefaultRoute
    Public Property PaperBased() As Boolean Implements IOrderSupport.PaperBased
    Public Property AllorNone() As Boolean Implements IOrderSupport.AllorNone
    Public Property MaxLeverage() As Single Implements IOrderSupport.MaxLeverage

    Public Sub AddAccountSupport(ByVal sAccountName As String, ByVal dMargin As Double, ByVal dCurrentEquity As Double, ByVal dCurrentBuyingPower As Double, ByVal dStartingBalance As Double, ByVal dAllocated As Double) Implements IOrderSupport.AddAccountSupport
        ' The indexer adds a new name or replaces an existing one, so a repeated name overwrites
        ' the earlier figures without error.
        mcolAccounts(sAccountName) = New CAccount With {.dMargin = dMargin, .dCurrentEquity = dCurrentEquity, .dCurrentBuyingPower = dCurrentBuyingPower, .dStartingBalance = dStartingBalance, .dAllocated = dAllocated}
    End Sub

    Public Sub RemoveAccountSupport(ByVal sAccountName As String) Implements IOrderSupport.RemoveAccountSupport
        ' Removing a name that isn't present does nothing.
        mcolAccounts.Remove(sAccountName)
    End Sub

    Public Function GetAccountName(ByVal nIndex As Integer) As String Implements IOrderSupport.GetAccountName
        ' Index is into the sorted names, from 0 to NumSupportedAccounts minus 1.
        Return mcolAccounts.Keys(nIndex)
    End Function

    Public Function GetAccountNames(ByRef asAccountNames() As String) As Integer Implements IOrderSupport.GetAccountNames
        ' ToArray gives a fresh array, so the caller may change it without touching the list.
        asAccountNames = mcolAccounts.Keys.ToArray()
        Return asAccountNames.Length
    End Function

    Public Sub GetAccountSupport(ByVal sAccountName As String, ByRef dMargin As Double, ByRef dCurrentEquity As Double, ByRef dCurrentBuyingPower As Double, ByRef dStartingBalance As Double, ByRef dAllocated As Double) Implements IOrderSupport.GetAccountSupport
        ' IndexOfKey gives -1 for an unknown name, and GetAccountSupportByIndex then fails, so
        ' check IsAccountSupported first.
        GetAccountSupportByIndex(mcolAccounts.IndexOfKey(sAccountName), dMargin, dCurrentEquity, dCurrentBuyingPower, dStartingBalance, dAllocated)
    End Sub

    Public Sub GetAccountSupportByIndex(ByVal nIndex As Integer, ByRef dMargin As Double, ByRef dCurrentEquity As Double, ByRef dCurrentBuyingPower As Double, ByRef dStartingBalance As Double, ByRef dAllocated As Double) Implements IOrderSupport.GetAccountSupportByIndex
        ' Fills the five ByRef outputs from the account at that sorted index.
        With mcolAccounts.Values(nIndex)
            dMargin = .dMargin
            dCurrentEquity = .dCurrentEquity
            dCurrentBuyingPower = .dCurrentBuyingPower
            dStartingBalance = .dStartingBalance
            dAllocated = .dAllocated
        End With
    End Sub

    Public Function IsAccountSupported(ByVal sAccountName As String) As Boolean Implements IOrderSupport.IsAccountSupported
        Return mcolAccounts.ContainsKey(sAccountName)
    End Function

    Public ReadOnly Property NumSupportedAccounts() As Integer Implements IOrderSupport.NumSupportedAccounts
        Get
            Return mcolAccounts.Count
        End Get
    End Property

    Public Sub AddOrderTypeSupport(ByVal nOrderType As IOrder.enuOrderType, ByVal anOrderActions() As IOrder.enuOrderAction, ByVal asOrderRoutes() As String, ByVal anOrderTIFs() As IOrder.enuTimeInForce, ByVal bAllowTimeTrigger As Boolean) Implements IOrderSupport.AddOrderTypeSupport
        ' As with accounts, a repeated order type replaces its earlier entry.
        mcolOrderTypes(nOrderType) = New COrderType With {.anActions = anOrderActions, .asRoutes = asOrderRoutes, .anTIFs = anOrderTIFs, .bAllowTimeTrigger = bAllowTimeTrigger}
    End Sub

    Public Sub RemoveOrderTypeSupport(ByVal nOrderType As IOrder.enuOrderType) Implements IOrderSupport.RemoveOrderTypeSupport
        ' Removing an absent order type does nothing.
        mcolOrderTypes.Remove(nOrderType)
    End Sub

    Public Function IsOrderTypeSupported(ByVal nOrderType As IOrder.enuOrderType) As Boolean Implements IOrderSupport.IsOrderTypeSupported
        Return mcolOrderTypes.ContainsKey(nOrderType)
    End Function

    Public Function IsOrderActionSupported(ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderAction As IOrder.enuOrderAction) As Boolean Implements IOrderSupport.IsOrderActionSupported
        ' AndAlso skips the lookup for an unsupported type, which returns False instead of
        ' failing; the stored actions array must not be Nothing.
        Return IsOrderTypeSupported(nOrderType) AndAlso Array.IndexOf(mcolOrderTypes(nOrderType).anActions, nOrderAction) >= 0
    End Function

    Public Function IsOrderRouteSupported(ByVal nOrderType As IOrder.enuOrderType, ByVal sOrderRoute As String) As Boolean Implements IOrderSupport.IsOrderRouteSupported
        ' Routes match ignoring case, so "NYSE" is found among routes given as "nyse"; the routes
        ' array must not be Nothing.
        Return IsOrderTypeSupported(nOrderType) AndAlso mcolOrderTypes(nOrderType).asRoutes.Contains(sOrderRoute, StringComparer.OrdinalIgnoreCase)
    End Function

    Public Function IsOrderTIFSupported(ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderTIF As IOrder.enuTimeInForce) As Boolean Implements IOrderSupport.IsOrderTIFSupported
        ' Same pattern as actions: False for an unknown type, otherwise a search of the stored
        ' times in force.
        Return IsOrderTypeSupported(nOrderType) AndAlso Array.IndexOf(mcolOrderTypes(nOrderType).anTIFs, nOrderTIF) >= 0
    End Function

    Public Function IsTimeTriggerSupported(ByVal nOrderType As IOrder.enuOrderType) As Boolean Implements IOrderSupport.IsTimeTriggerSupported
        ' An unknown order type gives False rather than an error.
        Return IsOrderTypeSupported(nOrderType) AndAlso mcolOrderTypes(nOrderType).bAllowTimeTrigger
    End Function

    Public Function GetOrderType(ByVal nIndex As Integer) As IOrder.enuOrderType Implements IOrderSupport.GetOrderType
        ' Index follows enum-value order, from 0 to NumSupportedOrderTypes minus 1.
        Return mcolOrderTypes.Keys(nIndex)
    End Function

    Public Function GetOrderTypes(ByRef anOrderTypes() As IOrder.enuOrderType) As Integer Implements IOrderSupport.GetOrderTypes
        anOrderTypes = mcolOrderTypes.Keys.ToArray()
        Return anOrderTypes.Length
    End Function

    Public Sub GetOrderTypeSupport(ByVal nOrderType As IOrder.enuOrderType, ByRef anOrderActions() As IOrder.enuOrderAction, ByRef asOrderRoutes() As String, ByRef anOrderTIFs() As IOrder.enuTimeInForce, ByRef bAllowTimeTrigger As Boolean) Implements IOrderSupport.GetOrderTypeSupport
        ' An unknown type gives index -1, which fails in GetOrderTypeSupportByIndex, so check
        ' IsOrderTypeSupported first.
        GetOrderTypeSupportByIndex(mcolOrderTypes.IndexOfKey(nOrderType), anOrderActions, asOrderRoutes, anOrderTIFs, bAllowTimeTrigger)
    End Sub

    Public Sub GetOrderTypeSupportByIndex(ByVal nIndex As Integer, ByRef anOrderActions() As IOrder.enuOrderAction, ByRef asOrderRoutes() As String, ByRef anOrderTIFs() As IOrder.enuTimeInForce, ByRef bAllowTimeTrigger As Boolean) Implements IOrderSupport.GetOrderTypeSupportByIndex
        With mcolOrderTypes.Values(nIndex)
            ' Hands back the stored arrays themselves, so changes made by the caller change this
            ' order type's support.
            anOrderActions = .anActions
            asOrderRoutes = .asRoutes
            anOrderTIFs = .anTIFs
            bAllowTimeTrigger = .bAllowTimeTrigger
        End With
    End Sub

    Public ReadOnly Property NumSupportedOrderTypes() As Integer Implements IOrderSupport.NumSupportedOrderTypes
        Get
            Return mcolOrderTypes.Count
        End Get
    End Property

End Class
