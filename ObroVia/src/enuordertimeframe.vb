' How long an order stays active, numbered 1 to 5; zero is not a member, so an unset value names
' no time frame.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("30E9A36A-D43F-4999-AE4E-E5FDD5776E0F")> _
Public Enum enuOrderTimeFrame
	enuOrderTimeFrameGoodForDay = 1
	enuOrderTimeFrameGoodTillCancelled = 2
	enuOrderTimeFrameGoodForDayAfterHours = 3
	enuOrderTimeFrameGoodTillCancelledAfterHours = 4
	enuOrderTimeFrameImmediateOrCancel = 5
End Enum
