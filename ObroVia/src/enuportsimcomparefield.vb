' Fields used to compare portfolio simulation rows, 0 to 16; enuStart and enuEnd mark an inclusive
' range, so a loop from one to the other visits 17 values, and enuNone shares 0 with enuStart.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("C0020746-858B-4647-AF78-FD514B9F85E8")> _
Public Enum enuPortSimCompareField
	enuNone = 0
	enuStart = 0
	enuLongShort = 1
	enuSymbol = 2
	enuExchange = 3
	enuAdvisor = 4
	enuBTHR = 5
	enuBTAPR = 6
	enuBTNumLongs = 7
	enuBTNumShorts = 8
	enuBTNumTrades = 9
	enuBTNumProfitableLongs = 10
	enuBTNumProfitableShorts = 11
	enuBTNumProfitableTrades = 12
	enuBTNetProfit = 13
	enuBTAvgProfitPerTrade = 14
	enuBTNumDaysInTrade = 15
	enuStrategy = 16
	enuEnd = 16
End Enum
