' Fill modes with no zero member, so a default-initialized value matches neither.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("32380EF6-3F99-480A-80E1-CDAC96AF2D0E")> _
Public Enum enuFillStyle
	enuFillStyleTransparent = 1
	enuFillStyleOpaque = 2
End Enum
