' Chart regions: fixed zones at 1–5, sixteen custom plot areas at 17–32 with their scales at
' 33–48, and special zones from 49; negative values mark no zone or the system plot.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("9B143C93-C5E8-460B-A35E-6CB119186FAA")> _
Public Enum enuPCDChartZone
	enuChartZoneNone = -1
	enuChartZoneSystemPlot = -2
	enuChartZonePricePlot = 1
	enuChartZonePriceScale = 2
	enuChartZoneVolumePlot = 3
	enuChartZoneVolumeScale = 4
	enuChartZoneStops = 5
	''' <summary>
	''' The custom plot offsets follow from this count of 16: plot N is 16 + N and its scale is 32 +
	''' N, so Plot5 is 21 and PlotScale5 is 37.
	''' </summary>
	enuNumPlotAreas = 16
	enuChartZonePlot1 = 17
	enuChartZonePlot2 = 18
	enuChartZonePlot3 = 19
	enuChartZonePlot4 = 20
	enuChartZonePlot5 = 21
	enuChartZonePlot6 = 22
	enuChartZonePlot7 = 23
	enuChartZonePlot8 = 24
	enuChartZonePlot9 = 25
	enuChartZonePlot10 = 26
	enuChartZonePlot11 = 27
	enuChartZonePlot12 = 28
	enuChartZonePlot13 = 29
	enuChartZonePlot14 = 30
	enuChartZonePlot15 = 31
	enuChartZonePlot16 = 32
	enuChartZonePlotScale1 = 33
	enuChartZonePlotScale2 = 34
	enuChartZonePlotScale3 = 35
	enuChartZonePlotScale4 = 36
	enuChartZonePlotScale5 = 37
	enuChartZonePlotScale6 = 38
	enuChartZonePlotScale7 = 39
	enuChartZonePlotScale8 = 40
	enuChartZonePlotScale9 = 41
	enuChartZonePlotScale10 = 42
	enuChartZonePlotScale11 = 43
	enuChartZonePlotScale12 = 44
	enuChartZonePlotScale13 = 45
	enuChartZonePlotScale14 = 46
	enuChartZonePlotScale15 = 47
	enuChartZonePlotScale16 = 48
	enuChartZoneFibST = 49
	enuChartZoneFibMT = 50
	enuChartZoneFibLT = 51
	enuChartZoneChevron = 52
	''' <summary>
	''' ValueNotSet is 0, distinct from None (-1), so a zero field means unassigned rather than
	''' explicitly no zone; the names after it are aliases.
	''' </summary>
	ValueNotSet = 0
	None = enuChartZoneNone
	PriceChart = enuChartZonePricePlot
	Custom1 = enuChartZonePlot1
	Custom16 = enuChartZonePlot16
End Enum
