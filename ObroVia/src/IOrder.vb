' Describes one order: its identity, symbol, account, bar periodicity, type, action, time in
' force, prices, quantities and status. Nested enums carry many alias names, and an alias shares
' its numeric value with the older enu-prefixed member it points to. It inherits IComparable, and
' Clone and CopyProperties let one order be duplicated or overwritten from another.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
''' <summary>
''' Implementations must supply CompareTo(Object) for sorting orders.
''' </summary>
<Guid("9114E6AA-C1E3-48D5-94DF-00C7E4372519")> Public Interface IOrder

    Inherits System.IComparable

    '*********************************************************************
    '** Description: Enumerates the type of order event that has occured
    '*********************************************************************
    <Guid("1FFDA917-5D3F-4A18-87A0-8A73DB745F87")> Enum enuOrderEvent
        enuOrderAcknowleged = 1
        enuOrderLive = 2
        enuOrderExecuted = 3
        enuOrderCanceled = 4
        enuOrderRejected = 5
        enuOrderEnter = 6
        enuOrderRemoved = 7
        enuOrderPriceUpdate = 8
        enuOrderCancelRejected = 9
        enuOrderReplacePlaced = 10
        enuOrderReplaceRejected = 11
        enuOrderExecuting = 12

        ''' <summary>
        ''' Each alias equals its target, so Received is 1, Executed and OrderFilled are both 3, and
        ''' ePendingNew is 6. A Select Case naming two aliases of one value repeats the same case,
        ''' and Enum.GetName or ToString on a shared value may return any of its names.
        ''' </summary>
        unknown = 0
        Received = enuOrderAcknowleged
        OrderLive = enuOrderLive
        Executed = enuOrderExecuted
        OrderFilled = enuOrderExecuted
        Canceled = enuOrderCanceled
        Rejected = enuOrderRejected
        OrderSubmitted = enuOrderEnter
        ePendingNew = enuOrderEnter
        PartiallyExecuted = enuOrderExecuting
        ''' <summary>
        ''' New event values continue after 12, with [Error] as 13 through Cancelable as 17, so they
        ''' do not collide with the enu-prefixed members.
        ''' </summary>
        [Error] = 13
        OrderError = [Error]
        Expired = 14
        AutoExpired = 15
        BracketOrderNotExecuted = 16
        Cancelable = 17
    End Enum

    '******************************************************************************
    ' Description: Enumerates the possible order types
    '******************************************************************************
    <Guid("F2345DAF-D0A5-4475-975C-CBA517D645E9")> Enum enuOrderType

        ''' <summary>
        ''' The enu-prefixed members run from 0 to 33 without gaps.
        ''' </summary>
        enuNoOrder = 0           ' No order.
        enuAON = 1
        enuCondOrdLimit = 2
        enuCondOrdMarket = 3
        enuDiscretionary = 4
        enuHidden = 5
        enuLimit = 6
        enuLimitClose = 7
        enuLimitOpen = 8
        enuLimitTrail = 9
        enuLimitTTO = 10
        enuMarket = 11
        enuMarketClose = 12
        enuMarketOpen = 13
        enuMarketTrail = 14
        enuMarketTTO = 15
        enuNormal = 16
        enuNOW = 17
        enuPartial = 18
        enuPNP = 19
        enuReserve = 20
        enuReserveDisc = 21
        enuReserveTTO = 22
        enuReservePEG = 23
        enuStopLimit = 24          ' Stop Limit order.
        enuStopMarket = 25
        enuStopTTO = 26
        enuStopLimitTTO = 27
        enuStopTrail = 28
        enuThru = 29
        enuTrailingStop = 30
        enuTTOOrder = 31
        enuLimitStop = 32        ' Limit + Stop order.
        enuBarOpen = 33
        ''' <summary>
        ''' Several aliases can share one value: MOC, AtMOC, MarketOnClose and enuMarketClose are
        ''' all 12, and [Stop], AtStop, SimpleStop and enuStopMarket are all 25.
        ''' </summary>
        Unknown = enuNoOrder
        Limit = enuLimit
        LimitOnClose = enuLimitClose
        LimitOnOpen = enuLimitOpen
        AtMarket = enuMarket
        eMarket = enuMarket
        AtMOC = enuMarketClose
        MarketOnClose = enuMarketClose
        MOC = enuMarketClose
        AtMOO = enuMarketOpen
        MarketOnOpen = enuMarketOpen
        StopLimit = enuStopLimit
        AtStop = enuStopMarket
        [Stop] = enuStopMarket
        SimpleStop = enuStopMarket
        ''' <summary>
        ''' Values from 34 to 74 extend past enuBarOpen (33), so adding an enu-prefixed member at 34
        ''' would collide with [Error].
        ''' </summary>
        [Error] = 34
        PercentAwayStop = 35
        Complex_ATR = 36
        Complex_ATR_Stop = 37
        Original_Sys_Exit = 38
        ArbCloseReenter1 = 39
        ArbCloseReenter2 = 40
        ArbOpenReenter1 = 41
        ArbOpenReenter2 = 42
        BOCancelSource = 43
        BOCancelTarget = 44
        BOCancelTargetDualComplete = 45
        BOSource = 46
        BOStopLoss = 47
        BOStopLossTgt = 48
        LimitSpreadCross = 49
        OTONotOptionGroupDel = 50
        OTONotOptionGroupSh = 51
        OptionExecute = 52
        OptionExercise = 53
        OptionNakedExecute = 54
        OptionNakedExercise = 55
        SpreadCreateTrailing = 56
        SpreadMarket = 57
        SpreadMarketToLimit = 58
        SpreadMidPoint = 59
        StopLoss = 60
        StopLossTarget = 61
        STCCreateStop = 62
        STCCreateStopLossAndTarget = 63
        STCCreateStopLossTarget = 64
        STCDeleteStopLossAndTarget = 65
        STCDeleteStopLossTarget = 66
        STCModifyStop = 67
        STCOCAStopLossTarget = 68
        STCTrailing = 69
        TrailingStopCloseExecutions = 70
        TrailingStopCloseSharesRemaining = 71
        TrailingStopOpenExecutions = 72
        TrailingStopOpenSharesRemaining = 73
        VenueRouting = 74
    End Enum

    <Guid("4BFAF62E-C1D8-44E5-8CBA-684536056950")> Enum enuTimeInForce
        enuNone = 0
        enuDay = 1
        enuDayNB = 2
        enuDayPlus = 3
        enuGTC = 4
        enuIOC = 5
        enuOPG = 6
        ''' <summary>
        ''' Aliases reuse 0 to 6. FillOrKill (7) and GoodTilDate (8) are new values.
        ''' </summary>
        unknown = enuNone
        Day = enuDay
        eDay = enuDay
        GoodTilCancel = enuGTC
        ImmedOrCancel = enuIOC
        WaitTillMarketOpen = enuOPG
        FillOrKill = 7
        GoodTilDate = 8
    End Enum

    ''' <summary>
    ''' There is no member for 0, and 0 is the value an unset field of this type holds.
    ''' </summary>
    <Guid("63080006-AE24-4DC9-8FA5-76EAD266124F")> Enum enuVolumeType
        enuAON = 1
        enuNORMAL = 2
        Shares = 3
        Percent = 4
    End Enum

    <Guid("AD6B80B2-A8FE-48DD-85E7-4F8C8897AC94")> Enum enuOrderAction
        enuNoAction = 0
        enuBuy = 1
        enuSell = 2
        enuSellShort = 3
        enuCover = 4
        Buy = enuBuy
        Sell = enuSell
        Sell_Short = enuSellShort
        ShortSale = enuSellShort
        Buy_To_Cover = enuCover
        eBuyToOpen = enuBuy
        eSell = enuSell
        eSellShort = enuSellShort
        eBuyToClose = enuCover
        eUndefined = enuNoAction
        ''' <summary>
        ''' Cancel (5) and CancelReplace (6) follow enuCover (4) and are not aliases.
        ''' </summary>
        Cancel = 5
        CancelReplace = 6
    End Enum

    ''' <summary>
    ''' No member has an explicit value, so values follow declaration order, from enuAboveClose = 0
    ''' to enuAboveOpen = 11. Inserting or reordering members changes the meaning of any stored
    ''' numbers.
    ''' </summary>
    <Guid("96B9CD8A-0B49-4C35-8FD7-A3F4427201BE")> Enum enuOffsetDirection
        enuAboveClose
        enuAboveHigh
        enuBelowClose
        enuBelowLow
        enuAboveEntry
        enuBelowEntry
        enuAboveClosePrior
        enuAboveHighPrior
        enuBelowClosePrior
        enuBelowLowPrior
        enuBelowOpen
        enuAboveOpen
    End Enum

    <Guid("7196EFCC-5E95-4A15-A4DF-5564427073C1")> Enum enuOffsetUnit
        enuOffsetUnitNone
        enuOffsetUnitATR
        enuOffsetUnitPercent
        enuOffsetUnitPoints
        enuOffsetVirtualLevel
        ''' <summary>
        ''' The earlier members take 0 to 4 by position, and Chasing is fixed at 5. A new member
        ''' added after enuOffsetVirtualLevel would also get 5 and duplicate Chasing.
        ''' </summary>
        Chasing = 5
    End Enum

    ''' <summary>
    ''' Returns IOrder directly, so callers need no cast. The interface does not inherit ICloneable.
    ''' </summary>
    Overloads Function Clone() As IOrder

    ''' <summary>
    ''' Copies into the current order from oOrderSource, the opposite direction to Clone, which
    ''' produces a new object.
    ''' </summary>
    Sub CopyProperties(ByVal oOrderSource As IOrder)


    Property AccountName() As String

    Property BarSubmittedDate() As Date

    Property Periodicity() As enuPeriodicity

    Property Compression() As Short

    Property SymbolType() As enuSymbolType

    Property BarExecutedDate() As Date

    Property Acknowledged() As Boolean

    Property OrderEvent() As enuOrderEvent

    Property Replaceable() As Boolean

    Property OrderDate() As Date

    Property OrderType() As enuOrderType

    Property LastPrice() As Double

    Property TrailOffset() As Double

    Property TimeLimit() As Integer

    Property TimeInForce() As enuTimeInForce

    Property VolumeType() As enuVolumeType

    Property Symbol() As String

    Property Country() As String

    Property Exchange() As String

    Property OrderNumber() As String

    Property OrigTraderID() As String

    Property OrderAction() As enuOrderAction

    Property DiscPrice() As Double

    Property LimitPrice() As Double

    Property StopPrice() As Double

    Property ExecutionPrice() As Double

    Property ExecutionDate() As Date

    Property PriceFactor() As Double

    ''' <summary>
    ''' The four quantity properties are Single, while prices are Double. Single holds every whole
    ''' number exactly only up to 16,777,216, so larger quantities can be rounded.
    ''' </summary>
    Property Quantity() As Single

    Property QuantityRemaining() As Single

    Property QuantityInPosition() As Single

    Property QuantityFilled() As Single

    Property Commission() As Double

    Property Message() As String

    Property Route() As String

    Property StopLossType() As Boolean

    Property RemoteID() As String

    Property Token() As String

    Property TraderID() As String

    Property OrderAtTime() As Date

    Property Submitted() As Boolean

    Property Margin() As Double


End Interface
