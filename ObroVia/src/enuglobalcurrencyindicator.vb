' Whether a currency is base, counter or absent; zero is enuInvalid, so an unset value reads as
' invalid.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("B827F689-969F-46E5-B278-D0D8051D8C1A")> _
Public Enum enuGlobalCurrencyIndicator
	enuInvalid = 0
	enuGlobalCurrencyBase = 1
	enuGlobalCurrencyCounter = 2
	enuGlobalCurrencyNotPresent = 3
End Enum
