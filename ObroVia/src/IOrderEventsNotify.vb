' Callback contract for order life-cycle events. Each handler receives the IOrder concerned, a
' submission error also carries a message, and Name identifies the listener. IOTUtility inherits
' this interface, so every IOTUtility implementation is also an order-event listener.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("B782A965-1EDD-4924-AD8D-A13AF45A66F7")> Public Interface IOrderEventsNotify

    ReadOnly Property Name() As String

    Sub OrderSubmitted(ByVal oOrder As IOrder)

    Sub OrderAcknowledged(ByVal oOrder As IOrder)

    Sub OrderExecuted(ByVal oOrder As IOrder)

    Sub OrderReplacePlaced(ByVal oOrder As IOrder)

    Sub OrderReplaceRejected(ByVal oOrder As IOrder)

    Sub OrderRemoved(ByVal oOrder As IOrder)

    Sub OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String)

    Sub OrderHistoryAdded(ByVal oOrder As IOrder)

    Sub OrderHistoryRemoved(ByVal oOrder As IOrder)

End Interface
