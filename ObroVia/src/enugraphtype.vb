' Kinds of drawn chart objects, numbered 0 through 21, with zero (enuGraphTypeOther) as the
' default.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("3AE4B870-8717-4505-86E8-F8AF1537278E")> _
Public Enum enuGraphType
	enuGraphTypeOther = 0
	''' <summary>
	''' These numbers differ from enuPCDGraphMode for the same shape: text is 1 here but 5 there, so
	''' convert between the two by name rather than by value.
	''' </summary>
	enuGraphTypeText = 1
	enuGraphTypeLine = 2
	enuGraphTypeSegment = 3
	enuGraphTypeRay = 4
	enuGraphTypeSupport = 5
	enuGraphTypeSystem = 6
	enuGraphTypeEights = 7
	enuGraphTypeAlert = 8
	enuGraphTypeSignalsArray = 9
	enuGraphTypeSignal = 10
	enuGraphTypeZigZag = 11
	enuGraphTypeFibonacciRetracement = 12
	enuGraphTypeRewardRisk = 13
	enuGraphTypePatternAssistant = 14
	enuGraphTypeChart = 15
	enuGraphTypeEquityCurve = 16
	enuGraphTypeFulcrum = 17
	enuGraphTypeStrategyFinderCurve = 18
	''' <summary>
	''' eTrendLine is an alias of enuGraphTypeLine (2), not a new kind; the band types resume
	''' numbering at 19.
	''' </summary>
	eTrendLine = enuGraphTypeLine
	eBollingerBands = 19
	eEnvelope = 20
	ePraboleBands = 21
End Enum
