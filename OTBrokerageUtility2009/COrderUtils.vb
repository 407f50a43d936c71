Option Strict Off
Option Explicit On

Imports ObroVia
Imports ObroVia.modLocalize

''' <summary>
''' What the program says about an order: its action, type and time in force as the user reads them.
''' </summary>
Public Class COrderUtils

    Public Shared Function OrderActionToString(ByVal nOrderAction As IOrder.enuOrderAction) As String
        Select Case nOrderAction
            Case IOrder.enuOrderAction.Buy : Return TL("Buy")
            Case IOrder.enuOrderAction.Sell : Return TL("Sell")
            Case IOrder.enuOrderAction.Sell_Short : Return TL("Sell Short")
            Case IOrder.enuOrderAction.Buy_To_Cover : Return TL("Buy to Cover")
            Case IOrder.enuOrderAction.Cancel : Return TL("Cancel")
            Case IOrder.enuOrderAction.CancelReplace : Return TL("Cancel/Replace")
            Case Else : Return TL("None")
        End Select
    End Function

    Public Shared Function OrderTypeToString(ByVal nOrderType As IOrder.enuOrderType) As String
        Select Case nOrderType
            Case IOrder.enuOrderType.AtMarket : Return TL("Market")
            Case IOrder.enuOrderType.Limit : Return TL("Limit")
            Case IOrder.enuOrderType.SimpleStop : Return TL("Stop")
            Case IOrder.enuOrderType.StopLimit : Return TL("Stop Limit")
            Case IOrder.enuOrderType.MarketOnClose : Return TL("Market on Close")
            Case IOrder.enuOrderType.MarketOnOpen : Return TL("Market on Open")
            Case IOrder.enuOrderType.LimitOnClose : Return TL("Limit on Close")
            Case IOrder.enuOrderType.LimitOnOpen : Return TL("Limit on Open")
            Case IOrder.enuOrderType.enuTrailingStop : Return TL("Trailing Stop")
            Case IOrder.enuOrderType.PercentAwayStop : Return TL("Percent Away Stop")
            Case IOrder.enuOrderType.Complex_ATR : Return TL("ATR")
            Case IOrder.enuOrderType.Complex_ATR_Stop : Return TL("ATR Stop")
            Case IOrder.enuOrderType.Original_Sys_Exit : Return TL("System Exit")
            Case IOrder.enuOrderType.Unknown : Return TL("None")
            Case Else : Return nOrderType.ToString()
        End Select
    End Function

    Public Shared Function OrderTIFToString(ByVal nTIF As IOrder.enuTimeInForce) As String
        Select Case nTIF
            Case IOrder.enuTimeInForce.Day : Return TL("Day")
            Case IOrder.enuTimeInForce.enuDayPlus : Return TL("Day+")
            Case IOrder.enuTimeInForce.GoodTilCancel : Return TL("Good Till Canceled")
            Case IOrder.enuTimeInForce.ImmedOrCancel : Return TL("Immediate or Cancel")
            Case IOrder.enuTimeInForce.WaitTillMarketOpen : Return TL("At the Open")
            Case IOrder.enuTimeInForce.FillOrKill : Return TL("Fill or Kill")
            Case IOrder.enuTimeInForce.GoodTilDate : Return TL("Good Till Date")
            Case Else : Return TL("None")
        End Select
    End Function

    Public Shared Function IsLimitOrder(ByVal nOrderType As IOrder.enuOrderType) As Boolean
        Select Case nOrderType
            Case IOrder.enuOrderType.Limit, IOrder.enuOrderType.StopLimit, IOrder.enuOrderType.enuLimitStop, _
                 IOrder.enuOrderType.LimitOnClose, IOrder.enuOrderType.LimitOnOpen
                Return True
        End Select
        Return False
    End Function

    Public Shared Function IsStopOrder(ByVal nOrderType As IOrder.enuOrderType) As Boolean
        Select Case nOrderType
            Case IOrder.enuOrderType.SimpleStop, IOrder.enuOrderType.StopLimit, IOrder.enuOrderType.enuLimitStop, _
                 IOrder.enuOrderType.enuTrailingStop, IOrder.enuOrderType.Complex_ATR_Stop
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Orders whose price is worked out from an offset, so it can follow the market.
    ''' </summary>
    Public Shared Function IsAdjustable(ByVal nOrderType As IOrder.enuOrderType) As Boolean
        Return IsLimitOrder(nOrderType) OrElse IsStopOrder(nOrderType)
    End Function

    ''' <summary>
    ''' A virtual (or stop) condition's order whose price chases the level the condition was
    ''' triggered at: its offsets are only known once the condition breaks.
    ''' </summary>
    Public Shared Function IsVirtualDependent(ByVal oCondition As ITradeCondition) As Boolean
        With oCondition
            If .ConditionType <> ITradeCondition.enuConditionType.Virtual AndAlso .ConditionType <> ITradeCondition.enuConditionType.Stop Then Return False
            Return (IsLimitOrder(.OrderType) AndAlso .LimitOffsetUnit = IOrder.enuOffsetUnit.Chasing) OrElse _
                   (IsStopOrder(.OrderType) AndAlso .StopOffsetUnit = IOrder.enuOffsetUnit.Chasing)
        End With
    End Function

    ''' <summary>
    ''' The price dOffset away from a bar's price (or the entry) in the direction given: the offset
    ''' in points, percent of that price, or ATRs of nATRPeriods bars; a virtual or chasing offset
    ''' is the level itself. bRound rounds to the series' tick size.
    ''' </summary>
    Public Shared Function GetPriceFromOffset(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal nATRPeriods As Integer, ByVal dOffset As Double, _
                                              ByVal nDirection As IOrder.enuOffsetDirection, ByVal nUnit As IOrder.enuOffsetUnit, ByVal dEntry As Double, ByVal bRound As Boolean) As Double
        Dim dBase As Double
        Dim nSign As Integer = 1
        Dim nPrior As Integer = Math.Max(nRec - 1, 0)

        If nUnit = IOrder.enuOffsetUnit.enuOffsetVirtualLevel OrElse nUnit = IOrder.enuOffsetUnit.Chasing Then Return dOffset
        Select Case nDirection
            Case IOrder.enuOffsetDirection.enuAboveClose : dBase = oDP.Close(nRec)
            Case IOrder.enuOffsetDirection.enuAboveHigh : dBase = oDP.High(nRec)
            Case IOrder.enuOffsetDirection.enuBelowClose : dBase = oDP.Close(nRec) : nSign = -1
            Case IOrder.enuOffsetDirection.enuBelowLow : dBase = oDP.Low(nRec) : nSign = -1
            Case IOrder.enuOffsetDirection.enuAboveEntry : dBase = dEntry
            Case IOrder.enuOffsetDirection.enuBelowEntry : dBase = dEntry : nSign = -1
            Case IOrder.enuOffsetDirection.enuAboveClosePrior : dBase = oDP.Close(nPrior)
            Case IOrder.enuOffsetDirection.enuAboveHighPrior : dBase = oDP.High(nPrior)
            Case IOrder.enuOffsetDirection.enuBelowClosePrior : dBase = oDP.Close(nPrior) : nSign = -1
            Case IOrder.enuOffsetDirection.enuBelowLowPrior : dBase = oDP.Low(nPrior) : nSign = -1
            Case IOrder.enuOffsetDirection.enuBelowOpen : dBase = oDP.Open(nRec) : nSign = -1
            Case IOrder.enuOffsetDirection.enuAboveOpen : dBase = oDP.Open(nRec)
        End Select

        Dim dAmount As Double
        Select Case nUnit
            Case IOrder.enuOffsetUnit.enuOffsetUnitPoints : dAmount = dOffset
            Case IOrder.enuOffsetUnit.enuOffsetUnitPercent : dAmount = dBase * dOffset / 100
            Case IOrder.enuOffsetUnit.enuOffsetUnitATR : dAmount = dOffset * AverageTrueRange(oDP, nRec, nATRPeriods)
        End Select

        Dim dPrice As Double = dBase + nSign * dAmount
        If bRound AndAlso oDP.TickSize > 0 Then dPrice = Math.Round(dPrice / oDP.TickSize) * oDP.TickSize
        Return dPrice
    End Function

    ''' <summary>
    ''' The average true range of the nPeriods bars up to nRec (fewer at the start of the series).
    ''' </summary>
    Private Shared Function AverageTrueRange(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal nPeriods As Integer) As Double
        Dim dSum As Double
        Dim nCount As Integer
        For n As Integer = Math.Max(nRec - Math.Max(nPeriods, 1) + 1, 0) To nRec
            Dim dRange As Double = oDP.High(n) - oDP.Low(n)
            If n > 0 Then dRange = Math.Max(oDP.High(n), oDP.Close(n - 1)) - Math.Min(oDP.Low(n), oDP.Close(n - 1))
            dSum += dRange
            nCount += 1
        Next
        Return IIf(nCount = 0, 0, dSum / nCount)
    End Function

    ''' <summary>
    ''' The price an order fills at on a bar: market orders at the open, market-on-close at the
    ''' close it was placed at (fClosePrev); a limit at its price, or
    ''' at the open when the bar opens beyond it in the order's favour; a stop at its price, or at
    ''' the open when the bar gaps past it (bGapFill); a relative stop (bOrderRelStop) takes profit
    ''' like a limit at the stop price.
    ''' </summary>
    Public Shared Function GetFillPrice(ByVal nOrderType As IOrder.enuOrderType, ByVal nOrderAction As IOrder.enuOrderAction, ByVal bOrderRelStop As Boolean, _
                                        ByVal dStop As Double, ByVal dLimit As Double, ByVal fQuantity As Single, _
                                        ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, ByVal fClosePrev As Single, ByVal bGapFill As Boolean) As Double
        Dim bBuy As Boolean = (nOrderAction = IOrder.enuOrderAction.Buy OrElse nOrderAction = IOrder.enuOrderAction.Buy_To_Cover)

        If bOrderRelStop Then
            dLimit = dStop
            nOrderType = IOrder.enuOrderType.Limit
        End If
        If nOrderType = IOrder.enuOrderType.StopLimit OrElse nOrderType = IOrder.enuOrderType.enuLimitStop Then nOrderType = IOrder.enuOrderType.Limit

        If IsLimitOrder(nOrderType) Then
            If bBuy Then Return IIf(fOpen < dLimit, fOpen, dLimit)
            Return IIf(fOpen > dLimit, fOpen, dLimit)
        End If
        If IsStopOrder(nOrderType) OrElse nOrderType = IOrder.enuOrderType.PercentAwayStop OrElse nOrderType = IOrder.enuOrderType.Complex_ATR Then
            If Not bGapFill Then Return dStop
            If bBuy Then Return IIf(fOpen > dStop, fOpen, dStop)
            Return IIf(fOpen < dStop, fOpen, dStop)
        End If
        If nOrderType = IOrder.enuOrderType.MarketOnClose Then Return fClosePrev
        Return fOpen
    End Function

    ''' <summary>
    ''' What a paper (simulated) or a base broker supports: market, limit, stop and stop-limit orders
    ''' and the trade plans' own kinds, every action, day and good-till-cancelled.
    ''' </summary>
    Public Shared Function GetBaseOrderSupport(ByVal bPaperBased As Boolean) As IOrderSupport
        Dim oSupport As New COrderSupport
        Dim anActions() As IOrder.enuOrderAction = {IOrder.enuOrderAction.Buy, IOrder.enuOrderAction.Sell, IOrder.enuOrderAction.Sell_Short, IOrder.enuOrderAction.Buy_To_Cover}
        Dim anTIFs() As IOrder.enuTimeInForce = {IOrder.enuTimeInForce.Day, IOrder.enuTimeInForce.GoodTilCancel}
        For Each nType As IOrder.enuOrderType In New IOrder.enuOrderType() {IOrder.enuOrderType.AtMarket, IOrder.enuOrderType.Limit, IOrder.enuOrderType.SimpleStop, _
                                                                           IOrder.enuOrderType.StopLimit, IOrder.enuOrderType.MarketOnClose, IOrder.enuOrderType.MarketOnOpen, _
                                                                           IOrder.enuOrderType.PercentAwayStop, IOrder.enuOrderType.Complex_ATR, IOrder.enuOrderType.Complex_ATR_Stop, _
                                                                           IOrder.enuOrderType.Original_Sys_Exit}
            oSupport.AddOrderTypeSupport(nType, anActions, New String() {""}, anTIFs, True)
        Next
        oSupport.PaperBased = bPaperBased
        Return oSupport
    End Function

End Class
