' Side of the chart for the price scale, with right as 0 and the default.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("90F8C9EA-A59A-488E-9F95-4A1623FFD63A")> _
Public Enum enuPriceScalePosition
	enuPriceScaleRight = 0
	enuPriceScaleLeft = 1
End Enum
