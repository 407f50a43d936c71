' Profile modes -1 to 4, with several aliases; enuModeTestProfile here is 2, whereas the same name
' in enuMode is 10.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("BB245ABB-7BDA-4DD0-9C03-D33BF5B4A2FC")> _
Public Enum enuProfileMode
	enuInvalid = -1
	enuEOD = 0
	enuRT = 1
	enuTest = 2
	kProfileModeEOD = enuEOD
	kProfileModeRT = enuRT
	eRealtime = enuRT
	kProfileModeTEST = enuTest
	enuModeTestProfile = enuTest
	AllRecs = 3
	CurrentProfile = 4
End Enum
