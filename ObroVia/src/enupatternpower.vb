' Pattern strength from off (0) to 5, with -1 meaning the toolbar setting applies; enuPatternWeak
' and enuVeryStrongPattern are aliases of 1 and 5.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("84AE24E7-7DF7-4158-BD5F-ED66BB6FD0F1")> _
Public Enum enuPatternPower
	enuPatternPowerToolbarDefined = -1
	enuPatternPowerOff = 0
	enuPatternPower1 = 1
	enuPatternPower2 = 2
	enuPatternPower3 = 3
	enuPatternPower4 = 4
	enuPatternPower5 = 5
	enuPatternWeak = enuPatternPower1
	enuVeryStrongPattern = enuPatternPower5
End Enum
