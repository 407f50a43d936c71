' Codes naming the data type of a field value, 0 through 6.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("14C4DF29-0EE4-4BFD-B3A4-657189BACACC")> _
Public Enum enuFieldType
	enuFieldTypeString = 0
	enuFieldTypeDate = 1
	enuFieldTypeBoolean = 2
	enuFieldTypeLong = 3
	enuFieldTypeSingle = 4
	enuFieldTypeDouble = 5
	enuFieldTypeBinary = 6
	''' <summary>
	''' Alias sharing value 2 with enuFieldTypeBoolean.
	''' </summary>
	OTTrueFalse = enuFieldTypeBoolean
End Enum
