' Pivot kinds: peak 0, valley 1 or either 2, with the Previous names as aliases.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("4521D0AE-DBB1-4745-B1B5-047D39DFB2FD")> _
Public Enum enuPivotPointType
	enuPeak = 0
	enuValley = 1
	enuAny = 2
	PreviousPivotHigh = enuPeak
	PreviousPivotLow = enuValley
End Enum
