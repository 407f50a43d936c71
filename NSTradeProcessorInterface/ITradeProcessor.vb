Option Strict On
Option Explicit On

''' <summary>
''' The trade copier's remote contract. The server publishes an object implementing both interfaces
''' at tcp://address:port/TradeProcessor.NotifyOrder; a client first asks for the version, then sends
''' its executed orders. What travels is serializable (marshalled by value).
''' </summary>
Public Interface ITradeProcessorVersion
    ''' <summary>
    ''' The version comes back as a plain Integer, by value. Nothing here fixes which numbers a
    ''' client should accept.
    ''' </summary>
    Function GetInterfaceVersion() As Integer
End Interface

''' <summary>
''' Both interfaces sit on the same published object, so a client can reach SendOrder through the
''' same proxy it used for the version.
''' </summary>
Public Interface ITradeProcessor
    ''' <summary>
    ''' bAccepted comes back False when the server has no trade processor running.
    ''' </summary>
    Sub SendOrder(ByVal oInfo As ITradeProcessorClientInfo, ByVal sTradePlanKey As String, ByVal oTPOrder As ITradeProcessorOrder, ByRef bAccepted As Boolean)
End Interface

''' <summary>
''' Who sends an order: the client's customer number and name, its machine, and the key made from
''' TimeStamp that the server checks.
''' </summary>
Public Interface ITradeProcessorClientInfo
    ''' <summary>
    ''' Every member is ReadOnly, so the server can only read what the client's object carries. The
    ''' values are fixed by whichever class implements the interface.
    ''' </summary>
    ReadOnly Property CustNum() As Integer
    ReadOnly Property FullName() As String
    ReadOnly Property ComputerUser() As String
    ReadOnly Property MachineName() As String
    ReadOnly Property Product() As String
    ReadOnly Property Key() As String
    ReadOnly Property TimeStamp() As Date
End Interface

''' <summary>
''' An order as it travels between client and server, with the trade copier's own enumerations.
''' </summary>
Public Interface ITradeProcessorOrder

    ''' <summary>
    ''' No member has an explicit value, so values count up from 0 in order: unknown is 0 and Stocks
    ''' is 15. Serialization carries an enum's underlying integer. Inserting or reordering a member
    ''' shifts every later value, so client and server must share the same list.
    ''' </summary>
    Enum enuSymbolType
        unknown
        BalanceOfPayments
        BondRating
        ConsumerPriceIndex
        CorpOrMuniBond
        GovernmentBond
        GovernmentNote
        IndustrialProd
        Intrest
        LeadingIndicator
        MoneySupply
        NonFarmPayroll
        Options
        QuarterlyGDP
        RateOfChange
        Stocks
        TBill
        TradeWeightedDollar
        USUnemploymentRate
        WeeklyUnemploymentClaim
    End Enum

    Enum enuPeriodicity
        unknown
        no_periodic_processing
        EveryMinute
        EveryFiveMinutes
        EveryHour
        Daily
        Weekly
        Monthly
        Quarterly
    End Enum

    ''' <summary>
    ''' This enum has no unknown member: Buy is 0, Sell 1, ShortSale 2, CancelReplace 3 and Cancel
    ''' 4.
    ''' </summary>
    Enum enuOrderAction
        Buy
        Sell
        ShortSale
        CancelReplace
        Cancel
    End Enum

    Enum enuOrderEvent
        unknown
        AutoExpired
        Executed
        ''' <summary>
        ''' Error is a reserved word in Visual Basic, so the member name is bracketed. It is written
        ''' as enuOrderEvent.Error elsewhere.
        ''' </summary>
        [Error]
        Expired
        Canceled
        OrderLive
        PartiallyExecuted
        Received
        Rejected
        BracketOrderNotExecuted
        Cancelable
    End Enum

    ''' <summary>
    ''' Members are numbered in order from Unknown (0), so AtMarket is 7. Adding a type anywhere but
    ''' the end renumbers every member after it on both sides.
    ''' </summary>
    Enum enuOrderType
        Unknown
        ArbCloseReenter1
        ArbCloseReenter2
        ArbOpenReenter1
        ArbOpenReenter2
        AtMOO
        AtMOC
        AtMarket
        AtStop
        BOCancelSource
        BOCancelTarget
        BOCancelTargetDualComplete
        BOSource
        BOStopLoss
        BOStopLossTgt
        [Error]
        LimitOnClose
        LimitOnOpen
        LimitSpreadCross
        MarketOnClose
        MarketOnOpen
        OTONotOptionGroupDel
        OTONotOptionGroupSh
        OptionExecute
        OptionExercise
        OptionNakedExecute
        OptionNakedExercise
        SpreadCreateTrailing
        SpreadMarket
        SpreadMarketToLimit
        SpreadMidPoint
        ''' <summary>
        ''' Stop is a Visual Basic statement keyword, hence the brackets, as with [Error].
        ''' </summary>
        [Stop]
        StopLimit
        StopLoss
        StopLossTarget
        STCCreateStop
        STCCreateStopLossAndTarget
        STCCreateStopLossTarget
        STCDeleteStopLossAndTarget
        STCDeleteStopLossTarget
        STCModifyStop
        STCOCAStopLossTarget
        STCTrailing
        TrailingStopCloseExecutions
        TrailingStopCloseSharesRemaining
        TrailingStopOpenExecutions
        TrailingStopOpenSharesRemaining
        VenueRouting
    End Enum

    Enum enuTimeInForce
        unknown
        Day
        FillOrKill
        GoodTilCancel
        GoodTilDate
        ImmedOrCancel
        WaitTillMarketOpen
    End Enum

    ''' <summary>
    ''' Two members with no unknown: Shares is 0 and Percent is 1, so Shares is the default.
    ''' </summary>
    Enum enuVolumeType
        Shares
        Percent
    End Enum

    ''' <summary>
    ''' Every property is read-write. A receiver can change any field of its own copy, and because
    ''' the order travels by value, those changes do not reach the sender.
    ''' </summary>
    Property AccountName() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property PriceFactor() As Double
    Property Margin() As Double
    Property Periodicity() As enuPeriodicity
    Property Compression() As Short
    Property Acknowledged() As Boolean
    Property BarExecutedDate() As Date
    Property BarSubmittedDate() As Date
    Property LastPrice() As Double
    Property DiscPrice() As Double
    Property LimitPrice() As Double
    Property StopPrice() As Double
    Property TrailOffset() As Double
    Property ExecutionDate() As Date
    Property ExecutionPrice() As Double
    Property Message() As String
    Property OrderAction() As enuOrderAction
    Property OrderAtTime() As Date
    Property OrderDate() As Date
    Property OrderEvent() As enuOrderEvent
    Property OrderNumber() As String
    Property OrderType() As enuOrderType
    Property OrigTraderID() As String
    Property Quantity() As Single
    Property QuantityFilled() As Single
    Property QuantityRemaining() As Single
    Property QuantityInPosition() As Single
    Property RemoteID() As String
    Property Replaceable() As Boolean
    Property Route() As String
    Property TimeInForce() As enuTimeInForce
    Property Token() As String
    Property TraderID() As String
    Property Submitted() As Boolean
    Property VolumeType() As enuVolumeType

End Interface
