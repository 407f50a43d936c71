' Keyed store of orders, looked up by order-number string. It also filters by account or by
' account plus symbol identity, and returns symbol lists as parallel ByRef arrays with an Integer
' count.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("38327153-EEF0-4AD6-A8F0-092C776788B6")> Public Interface IOrderCollection

    Sub ClearOrders()

    Sub RemoveOrder(ByVal sOrderNumber As String)

    Function ContainsOrder(ByVal sOrderNumber As String) As Boolean

    Function ContainsOrderEx(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

    ''' <summary>
    ''' The key is passed apart from oOrder, so it is not read from the order's own OrderNumber
    ''' property by this signature.
    ''' </summary>
    Sub AddOrder(ByVal sOrderNumber As String, ByVal oOrder As IOrder)

    Function OrdersByAccount(ByVal sAccountName As String) As IOrder()

    Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    ''' <summary>
    ''' Default property: for a collection c, c(sOrderNumber) reads or replaces the order stored
    ''' under that key.
    ''' </summary>
    Default Property Order(ByVal sOrderNumber As String) As IOrder

    ReadOnly Property Orders() As IOrder()

    ReadOnly Property OrdersEx(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOrder()

    ''' <summary>
    ''' Same filter as OrdersEx, but it returns a count and fills aoOrders ByRef for callers that
    ''' cannot use a parameterized property returning an array.
    ''' </summary>
    Function OrdersExVB6(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef aoOrders() As IOrder) As Integer

    ReadOnly Property NumOrders() As Integer

    ReadOnly Property NumOrdersByAccount(ByVal sAccountName As String) As Integer

End Interface
