' Chart palette color indexes, 0 to 30 with no gaps, so an array of 31 colors can be indexed
' directly by these values.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("D5DEEDD6-0440-4D71-A528-E4F14937EE96")> _
Public Enum enuPCDPalette
	enuPalPrice = 0
	enuPalVolume = 1
	enuPalScale = 2
	enuPalScaleText = 3
	enuPalBackground = 4
	enuPalGridlines = 5
	enuPalAsstlines = 6
	enuPalAsstbuytag = 7
	enuPalAsstselltag = 8
	enuPalOverlayplot = 9
	''' <summary>
	''' The five system plot colors occupy 10–14 in order, so system plot k maps to 9 + k.
	''' </summary>
	enuPalSysplot1 = 10
	enuPalSysplot2 = 11
	enuPalSysplot3 = 12
	enuPalSysplot4 = 13
	enuPalSysplot5 = 14
	enuPalBorder = 15
	enuPalSigLong = 16
	enuPalSigShort = 17
	enuPalSigExit = 18
	enuPalSidTxt = 19
	enuPalSidTxtSel = 20
	enuPalPcdMarkBT = 21
	enuPalGraphText = 22
	enuPalGraphLine = 23
	enuPalGraphAlert = 24
	enuPalGraphEights = 25
	enuPalSysGenEntry = 26
	enuPalSysGenExit = 27
	enuPalSysConfirmEntry = 28
	enuPalSysConfirmExit = 29
	enuPalSysBlue = 30
	''' <summary>
	''' MONOCHROME is an alias of enuPalScale (2), not a new palette slot.
	''' </summary>
	MONOCHROME = enuPalScale
End Enum
