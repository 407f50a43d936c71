' Modifier-key bits that combine with Or: Shift plus Ctrl is 3, and zero means no modifier.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("D5FF233E-05EA-4F1B-8023-0156C3D7B5C2")> _
Public Enum enuKeyMasks
	enuShiftMask = 1
	enuCtrlMask = 2
	enuAltMask = 4
End Enum
