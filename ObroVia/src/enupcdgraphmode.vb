' Interactive drawing modes 0 to 15, with 0 meaning none and serving as the default; long and
' short signals each have a plain and a reinforcing mode, at 8–11.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("FFA00856-1D8D-4C5C-BE90-7950F4A1C0DC")> _
Public Enum enuPCDGraphMode
	enuGraphModeNone = 0
	enuGraphModeLine = 1
	enuGraphModeSupport = 2
	enuGraphModeSegment = 3
	enuGraphModeRay = 4
	enuGraphModeText = 5
	enuGraphModeAlert = 6
	enuGraphModeEights = 7
	enuGraphModeLongSignal = 8
	enuGraphModeReinforcingLongSignal = 9
	enuGraphModeShortSignal = 10
	enuGraphModeReinforcingShortSignal = 11
	enuGraphModeFibonacciRetracement = 12
	enuGraphModeRewardRisk = 13
	enuGraphModeDelete = 14
	enuGraphModeFulcrum = 15
End Enum
