' Import sources 0 to 2, with NUMBER_IMPORT_TYPES (3) as their count for use as an exclusive loop
' bound, and -1 for none.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("323BA620-03C0-4d43-805D-C9BC761C8588")> _
Public Enum enuImportType
	enuImportInvalid = -1
	enuImportTypeExcel = 0
	enuImportTypeMDB = 1
	enuImportTypeText = 2
	NUMBER_IMPORT_TYPES = 3
End Enum
