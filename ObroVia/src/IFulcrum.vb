' Declares a fulcrum: a level built from two date/price points on a chart. It carries a state,
' arming and trading rules, cushion zones around the trade and fulcrum levels, activity counters,
' and the account, quantity and trade plan used for trading. Initialize and Clone both return an
' IFulcrum, and CopyProperties overwrites an existing instance. The IComparable base lets fulcrums
' be sorted.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("3FD707F5-9B0F-4C84-850C-CE8416CAA808")> _
Public Interface IFulcrum
    Inherits IComparable

#Region "Enums"

    ''' <summary>
    ''' States start at 1, so a State left at 0 names no state.
    ''' </summary>
    <Guid("43C44F23-14B4-43FF-9BD0-E780C83FD261")> _
    Enum enuFulcrumState
        enuActive = 1
        enuArmed = 2
        enuFired = 3
        enuInTrade = 4
        enuExpired = 5
    End Enum
    ''' <summary>
    ''' The armed rule and trade rule enums have identical members and values but are separate
    ''' types. With Option Strict On, converting one to the other needs an explicit cast.
    ''' </summary>
    <Guid("EC0D1306-3891-4F04-8F7D-32F4E5476F80")> _
    Enum enuFulcrumArmedRule
        enuLastTradeCrossesLevel = 0
        enuBarClosesThruLevel = 1
    End Enum
    <Guid("94FE18DB-8D76-4264-917D-A3DF68D70867")> _
    Enum enuFulcrumTradeRule
        enuLastTradeCrossesLevel = 0
        enuBarClosesThruLevel = 1
    End Enum
    ''' <summary>
    ''' Starts at 0, so a default TradeCondition or ArmedCondition reads as enuLong.
    ''' </summary>
    <Guid("820F3D80-86D7-40FA-B642-924E6DF90DA4")> _
    Enum enuFulcrumTradeCondition
        enuLong = 0
        enuShort = 1
        enuBoth = 2
    End Enum

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns an IFulcrum instead of nothing, as Clone does.
    ''' </summary>
    Function Initialize() As IFulcrum
    Function Clone() As IFulcrum

    Sub CopyProperties(ByVal oFulcrum As IFulcrum)

#End Region

#Region "Properties"

    Property FulcrumID As Integer
    Property State As enuFulcrumState
    Property AdjustPosition As Boolean
    Property ATRPeriods As Integer
    ''' <summary>
    ''' ArmedCondition uses the trade-condition enum, so arming and trading share the long, short
    ''' and both values.
    ''' </summary>
    Property ArmedCondition As enuFulcrumTradeCondition
    Property Broker As String
    Property Symbol As String
    Property Country As String
    Property Exchange As String
    Property SymbolType As enuSymbolType
    Property Periodicity As enuPeriodicity
    Property Compression As Short
    Property Date1 As Date     '*** Fulcrum first date
    Property Date2 As Date     '*** Fulcrum second date
    Property DateActivated As Date     '*** Fulcrum Activated date
    Property DateExpired As Date     '*** Fulcrum Expired date
    Property DateLastAnalyzed As Date     '*** Fulcrum Last analyzed date
    Property Price1 As Single       '*** Fulcrum first price
    Property Price2 As Single       '*** Fulcrum second price
    ''' <summary>
    ''' Each cushion has an active flag, a size, an IOrder.enuOffsetUnit unit, and an upper and a
    ''' lower level.
    ''' </summary>
    Property TradingCushionActive As Boolean
    Property TradingCushion As Single
    Property TradingCushionUnit As IOrder.enuOffsetUnit
    Property TradingUpperCushionLevel As Single
    Property TradingLowerCushionLevel As Single
    Property FulcrumCushionActive As Boolean
    Property FulcrumCushion As Single
    Property FulcrumCushionUnit As IOrder.enuOffsetUnit
    Property FulcrumUpperCushionLevel As Single
    Property FulcrumLowerCushionLevel As Single
    Property FulcrumLevel As Single
    Property RespectSignalDirection As Boolean
    Property AlwaysActive As Boolean
    ''' <summary>
    ''' PeriodsActive and PeriodsRemaining are whole-period counts kept beside AlwaysActive.
    ''' </summary>
    Property PeriodsActive As Integer
    Property PeriodsRemaining As Integer
    Property AccountName As String
    Property InitialQuantity As Single
    Property TradePlan As String
    Property ArmedRule As enuFulcrumArmedRule
    Property TradeRule As enuFulcrumTradeRule
    Property TradeCondition As enuFulcrumTradeCondition
    Property ReActivateCount As Integer
    ''' <summary>
    ''' Read-only, unlike State, which is writable.
    ''' </summary>
    ReadOnly Property Active As Boolean
    Property ArmWithinZone As Boolean

#End Region

End Interface
