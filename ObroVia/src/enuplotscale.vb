' Which scale a plot uses: its own (0, the default), price, or volume.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("F24AF561-0093-4948-8711-48E515CD541A")> _
Public Enum enuPlotScale
	enuPlotScaleCustom = 0
	enuPlotScalePrice = 1
	enuPlotScaleVolume = 2
End Enum
