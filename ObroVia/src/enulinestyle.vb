' Line dash styles 0 to 4; First and Last bound that range for loops, and the remaining names are
' aliases of existing values.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("F8BB14F2-3034-469C-B463-5C26E895C2CD")> _
Public Enum enuLineStyle
	enuLineStyleFirst = 0
	enuLineStyleSolid = 0
	enuLineStyleDash = 1
	enuLineStyleDot = 2
	enuLineStyleDashDot = 3
	enuLineStyleDashDotDot = 4
	enuLineStyleLast = 4
	enSolid = enuLineStyleSolid
	Dashed = enuLineStyleDash
	enDot = enuLineStyleDot
End Enum
