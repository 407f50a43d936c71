' Indicator categories numbered 0 to 8; 0 is enuIndicatorTypeUnknown, so an unset value reads as
' unknown.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("6A2E4A8C-B73F-414F-A50B-A2C87BC65D65")> _
Public Enum enuIndicatorType
	enuIndicatorTypeUnknown = 0
	enuIndicatorTypePriceBased = 1
	enuIndicatorTypePriceEnvelope = 2
	enuIndicatorTypeZeroBased = 3
	enuIndicatorTypeOscillator = 4
	enuIndicatorTypeLevel = 5
	enuIndicatorTypeAccumulation = 6
	enuIndicatorTypeCustomFilter = 7
	enuIndicatorTypeVolumeBased = 8
End Enum
