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

End Class
