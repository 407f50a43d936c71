' Plot kinds 0 to 7, with enuNumPlotTypes (8) as their count for arrays and loop bounds; the
' trailing names are aliases, and [Stop] is bracketed because Stop is a keyword.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("9213C110-4ADD-4DF3-9C7D-58EAEF2B0A70")> _
Public Enum enuPlotType
	enuPlotTypeNone = 0
	enuPlotTypeSystem = 1
	enuPlotTypeIndicator = 2
	enuPlotTypeFilter = 3
	enuPlotTypeStops = 4
	enuPlotTypePatterns = 5
	enuPlotTypeTradePlans = 6
	enuPlotTypeMeasurement = 7
	enuNumPlotTypes = 8
	System = enuPlotTypeSystem
	[Stop] = enuPlotTypeStops
	Pattern = enuPlotTypePatterns
	TradePlan = enuPlotTypeTradePlans
	TradePlans = enuPlotTypeTradePlans
End Enum
