' Pattern directions coded as negatives from -1 to -10; enuNAIrrelevant shares -7 with enuNone,
' and zero is not a member.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("F9F23CA4-2E07-4A8A-A548-272128BB379A")> _
Public Enum enuPatternDirection
	enuLongCurrent = -1
	enuLongRecent = -2
	enuLongDistant = -3
	enuShortCurrent = -4
	enuShortRecent = -5
	enuShortDistant = -6
	enuNone = -7
	enuBoth = -8
	enuNAIrrelevant = enuNone
	enuBuyTestAll = -9
	enuSellTestAll = -10
End Enum
