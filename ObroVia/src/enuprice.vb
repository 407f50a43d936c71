' Price components 1 to 6, with -1 as invalid; zero is not a member.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("A3A2FBCD-6426-4863-9890-52F0B1A03759")> _
Public Enum enuPrice
	enuInvalid = -1
	enuOpen = 1
	enuHigh = 2
	enuLow = 3
	enuClose = 4
	enuVolume = 5
	enuOpenInterest = 6
End Enum
