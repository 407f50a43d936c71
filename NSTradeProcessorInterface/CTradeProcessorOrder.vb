Option Strict On
Option Explicit On

''' <summary>
''' An order as the trade copier sends it, by value, from client to server.
''' </summary>
<Serializable()> _
Public Class CTradeProcessorOrder
    Implements ITradeProcessorOrder

    ''' <summary>
    ''' Each property is auto-implemented, so the class holds only data. Its hidden backing fields
    ''' are what &lt;Serializable()&gt; copies when the order crosses to the server. A new instance
    ''' starts with Nothing for every String, 0 for every number, Date.MinValue for every Date and
    ''' the first member for every enum.
    ''' </summary>
    Public Property AccountName() As String Implements ITradeProcessorOrder.AccountName
    Public Property Symbol() As String Implements ITradeProcessorOrder.Symbol
    Public Property Country() As String Implements ITradeProcessorOrder.Country
    Public Property Exchange() As String Implements ITradeProcessorOrder.Exchange
    ''' <summary>
    ''' Left unset, this reads as enuSymbolType.unknown, which is value 0.
    ''' </summary>
    Public Property SymbolType() As ITradeProcessorOrder.enuSymbolType Implements ITradeProcessorOrder.SymbolType
    Public Property PriceFactor() As Double Implements ITradeProcessorOrder.PriceFactor
    Public Property Margin() As Double Implements ITradeProcessorOrder.Margin
    Public Property Periodicity() As ITradeProcessorOrder.enuPeriodicity Implements ITradeProcessorOrder.Periodicity
    Public Property Compression() As Short Implements ITradeProcessorOrder.Compression
    Public Property Acknowledged() As Boolean Implements ITradeProcessorOrder.Acknowledged
    ''' <summary>
    ''' An unset date is Date.MinValue (1 January 0001). A receiver can tell it apart from a real
    ''' bar date by comparing with Date.MinValue.
    ''' </summary>
    Public Property BarExecutedDate() As Date Implements ITradeProcessorOrder.BarExecutedDate
    Public Property BarSubmittedDate() As Date Implements ITradeProcessorOrder.BarSubmittedDate
    Public Property LastPrice() As Double Implements ITradeProcessorOrder.LastPrice
    Public Property DiscPrice() As Double Implements ITradeProcessorOrder.DiscPrice
    Public Property LimitPrice() As Double Implements ITradeProcessorOrder.LimitPrice
    Public Property StopPrice() As Double Implements ITradeProcessorOrder.StopPrice
    Public Property TrailOffset() As Double Implements ITradeProcessorOrder.TrailOffset
    Public Property ExecutionDate() As Date Implements ITradeProcessorOrder.ExecutionDate
    Public Property ExecutionPrice() As Double Implements ITradeProcessorOrder.ExecutionPrice
    Public Property Message() As String Implements ITradeProcessorOrder.Message
    ''' <summary>
    ''' enuOrderAction has no unknown member, and Buy is its first member, value 0. So an order
    ''' whose action is never set travels as a Buy.
    ''' </summary>
    Public Property OrderAction() As ITradeProcessorOrder.enuOrderAction Implements ITradeProcessorOrder.OrderAction
    Public Property OrderAtTime() As Date Implements ITradeProcessorOrder.OrderAtTime
    Public Property OrderDate() As Date Implements ITradeProcessorOrder.OrderDate
    Public Property OrderEvent() As ITradeProcessorOrder.enuOrderEvent Implements ITradeProcessorOrder.OrderEvent
    Public Property OrderNumber() As String Implements ITradeProcessorOrder.OrderNumber
    Public Property OrderType() As ITradeProcessorOrder.enuOrderType Implements ITradeProcessorOrder.OrderType
    Public Property OrigTraderID() As String Implements ITradeProcessorOrder.OrigTraderID
    ''' <summary>
    ''' Quantities are Single, while prices are Double. A Single holds integers exactly only up to
    ''' 16,777,216, so 16,777,217 shares would arrive as 16,777,216. Nothing in this class keeps
    ''' Quantity, QuantityFilled and QuantityRemaining consistent; the sender sets each one.
    ''' </summary>
    Public Property Quantity() As Single Implements ITradeProcessorOrder.Quantity
    Public Property QuantityFilled() As Single Implements ITradeProcessorOrder.QuantityFilled
    Public Property QuantityRemaining() As Single Implements ITradeProcessorOrder.QuantityRemaining
    Public Property QuantityInPosition() As Single Implements ITradeProcessorOrder.QuantityInPosition
    Public Property RemoteID() As String Implements ITradeProcessorOrder.RemoteID
    Public Property Replaceable() As Boolean Implements ITradeProcessorOrder.Replaceable
    Public Property Route() As String Implements ITradeProcessorOrder.Route
    Public Property TimeInForce() As ITradeProcessorOrder.enuTimeInForce Implements ITradeProcessorOrder.TimeInForce
    Public Property Token() As String Implements ITradeProcessorOrder.Token
    Public Property TraderID() As String Implements ITradeProcessorOrder.TraderID
    Public Property Submitted() As Boolean Implements ITradeProcessorOrder.Submitted
    ''' <summary>
    ''' Left unset, this reads as Shares, the first member (0) of enuVolumeType.
    ''' </summary>
    Public Property VolumeType() As ITradeProcessorOrder.enuVolumeType Implements ITradeProcessorOrder.VolumeType

End Class
