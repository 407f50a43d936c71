Imports ObroVia
Imports BradaTia

''' <summary>
''' The program's listener to the brokers' order events, which the broker manager relays: an executed
''' order goes to the web service's trade log (goWebComm: the order's execution, and its transaction
''' in the position of its symbol). The other events need nothing of the program.
''' </summary>
Public Class COrderEventsNotify
    Implements IOrderEventsNotify

    Public ReadOnly Property Name() As String Implements IOrderEventsNotify.Name
        Get
            Return "OT2009"
        End Get
    End Property

    Public Sub OrderExecuted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderExecuted
        Dim oWebComm As OTWeb2009.CWebComm = OTCore2009.modMain.goWebComm
        Dim nCustNum As Integer = OTCore2009.modMain.goSecurity.CustomerNumber
        Dim sBroker As String = If(goBrokerManager.DefaultBroker Is Nothing, "", goBrokerManager.DefaultBroker.Name)
        If oWebComm Is Nothing Then Return
        oWebComm.SetOrderExecution(oOrder.ExecutionDate, nCustNum, sBroker, oOrder.AccountName)
        oWebComm.SavePositionTransaction(nCustNum, sBroker, oOrder.AccountName, oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, oOrder.ExecutionDate, _
                                         oOrder.ExecutionDate, oOrder.OrderAction, oOrder.OrderType, oOrder.QuantityFilled, oOrder.ExecutionPrice, oOrder.Commission, oOrder.QuantityFilled * oOrder.ExecutionPrice)
    End Sub

    Public Sub OrderSubmitted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderSubmitted
    End Sub

    Public Sub OrderAcknowledged(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderAcknowledged
    End Sub

    Public Sub OrderReplacePlaced(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderReplacePlaced
    End Sub

    Public Sub OrderReplaceRejected(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderReplaceRejected
    End Sub

    Public Sub OrderRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderRemoved
    End Sub

    Public Sub OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String) Implements IOrderEventsNotify.OrderSubmissionError
    End Sub

    Public Sub OrderHistoryAdded(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryAdded
    End Sub

    Public Sub OrderHistoryRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryRemoved
    End Sub

End Class
