' Cursor shape codes 0 to 15, plus 99 for a custom cursor; the members are listed out of numeric
' order, so a member's position does not follow its value.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("65E80AE1-9236-4B77-8A1F-81E0E6B5F38F")> _
Public Enum enuMousePointers
	enuArrow = 1
	enuArrowHourGlass = 13
	enuArrowQuestion = 14
	enuCrossHair = 2
	enuCustom = 99
	enuDefault = 0
	enuHourGlass = 11
	enuIBeam = 3
	enuIconPointer = 4
	enuNoDrop = 12
	enuSizeAll = 15
	enuSizeNESW = 6
	enuSizeNS = 7
	enuSizeNWSE = 8
	enuSizePointer = 5
	enuSizeWE = 9
	enuUpArrow = 10
End Enum
