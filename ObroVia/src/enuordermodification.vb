' Outcome of changing an order: 0 is the only success, and 1 to 3 give the reason the change did
' not succeed.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("E6F2C6E0-2C58-4A94-B982-F8980A11D70E")> _
Public Enum enuOrderModification
	enuOrderModificationSuccess = 0
	enuOrderModificationUnknownError = 1
	enuOrderModificationAlreadyExecuted = 2
	enuOrderModificationUnknownOrder = 3
End Enum
