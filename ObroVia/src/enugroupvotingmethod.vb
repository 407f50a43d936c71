' How the votes of a group's members combine: majority, all or percentage; no member is zero.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("DBD0D1BC-78C5-4191-9E0E-EACE6FA7B3F0")> _
Public Enum enuGroupVotingMethod
	enuMajority = 1
	enuAll = 2
	enuPercentage = 3
End Enum
