' Two line flag codes stored as a 16-bit Short, so every value must fit in Short range.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("1CD93345-B82A-405B-A54E-1758CFFEEB64")> _
Public Enum enuLineFlags As Short
	B = 22
	BF = 38
End Enum
