' Quote fields as single-bit flags, so several can be combined with Or into one mask and tested
' with And.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("304E9E63-CD2F-4E19-9812-E017ECE71DF7")> _
Public Enum enuField
	enuFieldOpen = 1
	enuFieldHigh = 2
	enuFieldLow = 4
	enuFieldLast = 8
	enuFieldPrevClose = 16
	enuFieldBid = 32
	enuFieldAsk = 64
	enuFieldVolume = 128
	enuFieldOpenInt = 256
	enuFieldTradeSize = 512
	enuFieldBidSize = 1024
	enuFieldAskSize = 2048
	enuFieldBidExchange = 4096
	enuFieldAskExchange = 8192
	enuFieldTradeTime = 16384
	enuField52WeekHigh = 32768
	enuField52WeekLow = 65536
	enuFieldNet = 131072
	enuFieldNetPct = 262144
	enuFieldBidIndicator = 524288
	enuFieldSymbolType = 1048576
	enuFieldExLast = 2097152
	enuFieldClose = 4194304
	enuFieldBidTime = 8388608
	enuFieldAskTime = 16777216
    ''' <summary>
    ''' Int32.MaxValue sets all 31 low bits, covering every flag above and any further bit up to
    ''' 2^30.
    ''' </summary>
    enuFieldAll = 2147483647
End Enum
