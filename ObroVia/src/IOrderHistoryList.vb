' Position-based list of past orders. AddOrder returns an Integer, removal works by object or by
' index, lookups work by object, order number or account, and the default property reads or
' replaces an entry by index, unlike the string-keyed IOrderCollection.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("63E350B8-EDBA-406D-8670-1C268528A5FC")> Public Interface IOrderHistoryList

    Sub ClearOrders()

    Function AddOrder(ByVal oOrderHist As IOrder) As Integer

    Sub RemoveOrder(ByVal oOrderHist As IOrder)

    Sub RemoveOrderAt(ByVal nIndex As Integer)

    Function IndexOfOrder(ByVal oOrderHist As IOrder) As Integer

    Function GetOrderByNumber(ByVal sOrderNumber As String) As IOrder

    ''' <summary>
    ''' The parameter here is sAccountNumber, while the other collections use sAccountName, which
    ''' matters for named arguments.
    ''' </summary>
    Function OrdersByAccount(ByVal sAccountNumber As String) As IOrder()

    Default Property Order(ByVal nIndex As Integer) As IOrder

    ReadOnly Property Orders() As IOrder()

    ReadOnly Property NumOrders() As Integer

End Interface
