Option Strict Off
Option Explicit On
''' <summary>
''' The side of a signal or pattern: long buys, short sells.
''' </summary>
<System.Runtime.InteropServices.Guid(enuSignalSign_GUID)> _
Public Enum enuSignalSign
	enuShort = -1
	enuNone = 0
	enuLong = 1
	SigShort = enuShort
	SigLong = enuLong
End Enum
