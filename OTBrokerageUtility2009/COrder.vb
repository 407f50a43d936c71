Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' An order as the program hands it to a broker: what to trade, how, and what became of it.
''' </summary>
<Serializable()> Public Class COrder
    Implements IOrder

    ''' <summary>
    ''' String properties start as String.Empty, never Nothing, and the rest start at their type's
    ''' default. Serializable lets an order be passed by value, for example over Remoting.
    ''' </summary>
    Public Property AccountName() As String = String.Empty Implements IOrder.AccountName
    Public Property BarSubmittedDate() As Date Implements IOrder.BarSubmittedDate
    Public Property Periodicity() As enuPeriodicity Implements IOrder.Periodicity
    Public Property Compression() As Short Implements IOrder.Compression
    Public Property SymbolType() As enuSymbolType Implements IOrder.SymbolType
    Public Property BarExecutedDate() As Date Implements IOrder.BarExecutedDate
    Public Property Acknowledged() As Boolean Implements IOrder.Acknowledged
    Public Property OrderEvent() As IOrder.enuOrderEvent Implements IOrder.OrderEvent
    Public Property Replaceable() As Boolean Implements IOrder.Replaceable
    Public Property OrderDate() As Date Implements IOrder.OrderDate
    Public Property OrderType() As IOrder.enuOrderType Implements IOrder.OrderType
    Public Property LastPrice() As Double Implements IOrder.LastPrice
    Public Property TrailOffset() As Double Implements IOrder.TrailOffset
    Public Property TimeLimit() As Integer Implements IOrder.TimeLimit
    Public Property TimeInForce() As IOrder.enuTimeInForce Implements IOrder.TimeInForce
    Public Property VolumeType() As IOrder.enuVolumeType Implements IOrder.VolumeType
    Public Property Symbol() As String = String.Empty Implements IOrder.Symbol
    Public Property Country() As String = String.Empty Implements IOrder.Country
    Public Property Exchange() As String = String.Empty Implements IOrder.Exchange
    Public Property OrderNumber() As String = String.Empty Implements IOrder.OrderNumber
    Public Property OrigTraderID() As String = String.Empty Implements IOrder.OrigTraderID
    Public Property OrderAction() As IOrder.enuOrderAction Implements IOrder.OrderAction
    Public Property DiscPrice() As Double Implements IOrder.DiscPrice
    Public Property LimitPrice() As Double Implements IOrder.LimitPrice
    Public Property StopPrice() As Double Implements IOrder.StopPrice
    Public Property ExecutionPrice() As Double Implements IOrder.ExecutionPrice
    Public Property ExecutionDate() As Date Implements IOrder.ExecutionDate
    Public Property PriceFactor() As Double Implements IOrder.PriceFactor
    ''' <summary>
    ''' All four quantities are Single, so fractional amounts are kept.
    ''' </summary>
    Public Property Quantity() As Single Implements IOrder.Quantity
    Public Property QuantityRemaining() As Single Implements IOrder.QuantityRemaining
    Public Property QuantityInPosition() As Single Implements IOrder.QuantityInPosition
    Public Property QuantityFilled() As Single Implements IOrder.QuantityFilled
    Public Property Commission() As Double Implements IOrder.Commission
    Public Property Message() As String = String.Empty Implements IOrder.Message
    Public Property Route() As String = String.Empty Implements IOrder.Route
    Public Property StopLossType() As Boolean Implements IOrder.StopLossType
    Public Property RemoteID() As String = String.Empty Implements IOrder.RemoteID
    Public Property Token() As String = String.Empty Implements IOrder.Token
    Public Property TraderID() As String = String.Empty Implements IOrder.TraderID
    Public Property OrderAtTime() As Date Implements IOrder.OrderAtTime
    Public Property Submitted() As Boolean Implements IOrder.Submitted
    Public Property Margin() As Double Implements IOrder.Margin

    ''' <summary>
    ''' A copy with every property of this order.
    ''' </summary>
    Public Overloads Function Clone() As IOrder Implements IOrder.Clone
        ' MemberwiseClone copies the backing fields shallowly, but every property is a value type
        ' or an immutable String, so the copy shares no mutable state with this order.
        Return DirectCast(MemberwiseClone(), IOrder)
    End Function

    ''' <summary>
    ''' Overwrites every property declared above, in the same order, from any IOrder, including
    ''' OrderNumber, Submitted and Acknowledged. Unlike Clone, it keeps this object's identity, so
    ''' references to it see the new values.
    ''' </summary>
    Public Sub CopyProperties(ByVal oOrderSource As IOrder) Implements IOrder.CopyProperties
        AccountName = oOrderSource.AccountName
        BarSubmittedDate = oOrderSource.BarSubmittedDate
        Periodicity = oOrderSource.Periodicity
        Compression = oOrderSource.Compression
        SymbolType = oOrderSource.SymbolType
        BarExecutedDate = oOrderSource.BarExecutedDate
        Acknowledged = oOrderSource.Acknowledged
        OrderEvent = oOrderSource.OrderEvent
        Replaceable = oOrderSource.Replaceable
        OrderDate = oOrderSource.OrderDate
        OrderType = oOrderSource.OrderType
        LastPrice = oOrderSource.LastPrice
        TrailOffset = oOrderSource.TrailOffset
        TimeLimit = oOrderSource.TimeLimit
        TimeInForce = oOrderSource.TimeInForce
        VolumeType = oOrderSource.VolumeType
        Symbol = oOrderSource.Symbol
        Country = oOrderSource.Country
        Exchange = oOrderSource.Exchange
        OrderNumber = oOrderSource.OrderNumber
        OrigTraderID = oOrderSource.OrigTraderID
        OrderAction = oOrderSource.OrderAction
        DiscPrice = oOrderSource.DiscPrice
        LimitPrice = oOrderSource.LimitPrice
        StopPrice = oOrderSource.StopPrice
        ExecutionPrice = oOrderSource.ExecutionPrice
        ExecutionDate = oOrderSource.ExecutionDate
        PriceFactor = oOrderSource.PriceFactor
        Quantity = oOrderSource.Quantity
        QuantityRemaining = oOrderSource.QuantityRemaining
        QuantityInPosition = oOrderSource.QuantityInPosition
        QuantityFilled = oOrderSource.QuantityFilled
        Commission = oOrderSource.Commission
        Message = oOrderSource.Message
        Route = oOrderSource.Route
        StopLossType = oOrderSource.StopLossType
        RemoteID = oOrderSource.RemoteID
        Token = oOrderSource.Token
        TraderID = oOrderSource.TraderID
        OrderAtTime = oOrderSource.OrderAtTime
        Submitted = oOrderSource.Submitted
        Margin = oOrderSource.Margin
    End Sub

    ''' <summary>
    ''' Orders sort by the time they were placed.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Uses Date.CompareTo: an order placed at 09:30 against one at 10:00 gives a negative
        ' result, so it sorts first. Equal times give 0, leaving their relative order up to the
        ' sort. A non-IOrder argument fails the DirectCast.
        Return OrderDate.CompareTo(DirectCast(obj, IOrder).OrderDate)
    End Function

End Class
