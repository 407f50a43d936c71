' Mouse button bits that combine with Or; left plus middle is 5.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("A7DCF10B-5732-4165-B495-0E8B5463C63A")> _
Public Enum enuMouseButtons
	enuLeftButton = 1
	enuRightButton = 2
	enuMiddleButton = 4
End Enum
