' Graph property ids in a consecutive negative block from -9999 to -9995, well away from the
' 200–228 fulcrum property ids.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("0032A4FB-71C2-4E2D-9330-540EFF0DB2A6")> _
Public Enum enuGraphProp
	enuGraphPropChartZone = -9999
	enuGraphPropDataPeriod = -9998
	enuGraphPropDataCompression = -9997
	enuGraphType = -9996
	enuGraphActive = -9995
End Enum
