' Unit for a price distance: ATR, percent or points, with 0 meaning none.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("94CD6922-90E4-4084-9192-B58B0F279984")> _
Public Enum enuPriceUnit
	enuPriceUnitNone = 0
	enuPriceUnitATR = 1
	enuPriceUnitPercent = 2
	enuPriceUnitPoints = 3
End Enum
