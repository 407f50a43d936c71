' Callback contract for an order-notification listener: a read-only Name plus one Sub per order
' event (submitted, acknowledged, removed, history added, history deleted), each passed the
' affected IOrder.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("64FF41BA-1AF1-4A58-A21D-B64A99B8577E")>
Public Interface IOrderNotificationEventsNotify


#Region "Properties"

ReadOnly Property Name() As String

#End Region

#Region "Methods"

Sub OrderNotificationSubmitted(ByVal oOrder As IOrder)

Sub OrderNotificationAcknowledged(ByVal oOrder As IOrder)

Sub OrderNotificationRemoved(ByVal oOrder As IOrder)

Sub OrderNotificationHistoryAdded(ByVal oOrder As IOrder)

Sub OrderNotificationHistoryDeleted(ByVal oOrder As IOrder)

#End Region

End Interface
