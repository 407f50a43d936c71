' Whether a run covers the current list or every list in the profile; zero is not a member.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("63ACA2E0-7FE2-43CE-86B9-9CD128AD7B37")> _
Public Enum enuListRunOptions
	enuCurrentList = 1
	enuAllListsInProfile = 2
End Enum
