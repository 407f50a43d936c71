' Grid kinds as single-bit flags from 1 to 32 that combine with Or; GRID_FOCUS Or GRID_WATCH is
' 17.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("13C8A910-8499-4d46-9907-7C3DADB917D8")> _
Public Enum enuFLGrid
	GRID_FOCUS = 1
	GRID_EASY = 2
	GRID_USER = 4
	GRID_WORDEN = 8
	GRID_WATCH = 16
	GRID_GROUP = 32
End Enum
