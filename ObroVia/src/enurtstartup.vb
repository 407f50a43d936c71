' When real-time data starts; eLive is an alias of enuManual (2).
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("27E5DC7E-48D9-4067-BABF-A55EF7D97D46")> _
Public Enum enuRTStartup
	enuAlways = 0
	enuRTProfile = 1
	enuManual = 2
	eLive = enuManual
End Enum
