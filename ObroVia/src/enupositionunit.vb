' Whether a position size is in dollars (0, the default) or in shares.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("54C0741B-1F2D-4C32-8DDA-C6C8FC3DAE1A")> _
Public Enum enuPositionUnit
	enuDollars = 0
	enuShares = 1
End Enum
