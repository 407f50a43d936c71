' Chart recalculation scope; enuRecalcChartAll is 3, the Or of the system plot (1) and refresh (2)
' values.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("7A270BDA-8462-48B4-A5E8-9C4CD81728E5")> _
Public Enum enuRecalcChart
	enuRecalcChartSystemPlot = 1
	enuRecalcChartRefresh = 2
	enuRecalcChartAll = 3
End Enum
