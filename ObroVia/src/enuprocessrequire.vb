Option Strict Off
Option Explicit On
''' <summary>
''' Bit flags that combine with Or; ALL is 15, which sets only the first four flags (1, 2, 4, 8), so
''' any flag from 16 upward must be added separately.
''' </summary>
<System.Runtime.InteropServices.Guid("92FE35EE-B602-4A27-A5DA-335D78386484")> _
Public Enum enuProcessRequire
	None = 0
	NotInDataEvent = 1
	NotInAnalysisEvent = 2
	SameProfile = 4
	SameMode = 8
	ALL = 15
	AllowDuringExiting = 16
	AllowOnlyOnce = 32
	EmptyCallstack = 64
	NoUserInteraction = 128
	AlwaysRunThroughTheQueue = 256
	ScanNLL = 512
End Enum
