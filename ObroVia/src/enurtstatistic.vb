' Real-time quote statistics 1 to 22; for 1 through 20 the matching enuField flag is 2^(value −
' 1), for example enuRTNet 18 with enuFieldNet 131072, but BidTime and AskTime map to 2^23 and
' 2^24.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("DF655AEC-6135-4C52-B6AA-FA2A4C8C79A2")> _
Public Enum enuRTStatistic
	enuRTOpen = 1
	enuRTHigh = 2
	enuRTLow = 3
	enuRTLast = 4
	enuRTPrevClose = 5
	enuRTBid = 6
	enuRTAsk = 7
	enuRTVolume = 8
	enuRTOpenInt = 9
	enuRTTradeSize = 10
	enuRTBidSize = 11
	enuRTAskSize = 12
	enuRTBidExchange = 13
	enuRTAskExchange = 14
	enuRTTradeTime = 15
	enuRT52WeekHigh = 16
	enuRT52WeekLow = 17
	enuRTNet = 18
	enuRTNetPct = 19
	enuRTBidIndicator = 20
	enuRTBidTime = 21
	enuRTAskTime = 22
End Enum
