' Values rise from High (0) through Normal to Low (2), with System at 3; High is the default.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("1456AD69-1C08-4CE4-AD17-66CCE3892655")> _
Public Enum enuPriority
	enuPriorityHigh = 0
	enuPriorityNormal = 1
	enuPriorityLow = 2
	enuPrioritySystem = 3
End Enum
