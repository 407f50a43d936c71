' Data type of a parameter, 0 to 6; liString and liEnum are aliases of 3 and 4, and Float is zero,
' the default.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("DC2345F5-5F69-4BF5-AFAD-ABB3B9430B08")> _
Public Enum enuParamType
	enuParamTypeFloat = 0
	enuParamTypeInteger = 1
	enuParamTypeBoolean = 2
	enuParamTypeString = 3
	enuParamTypeEnum = 4
	enuParamTypePeriod = 5
	enuParamTypePlot = 6
	liString = enuParamTypeString
	liEnum = enuParamTypeEnum
End Enum
