' Bar periods: -1 is invalid, 0 is ticks, Minutes through Yearly are numbered implicitly, and 255
' means all.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("AFFC7AB4-2C1F-45B7-A5A0-41FF0E6F814C")> _
Public Enum enuPeriodicity
	enuPeriodInvalid = -1
	enuPeriodTicks = 0
	''' <summary>
	''' A member without an initializer takes the previous value plus one, so Minutes is 1, Daily 2,
	''' Weekly 3, Monthly 4, Quarterly 5 and Yearly 6.
	''' </summary>
	enuPeriodMinutes
	enuPeriodDaily
	enuPeriodWeekly
	enuPeriodMonthly
	enuPeriodQuarterly
	enuPeriodYearly
	enuPeriodAll = 255
	Unknown = enuPeriodInvalid
	Tick = enuPeriodTicks
	Intraday = enuPeriodMinutes
	EveryMinute = enuPeriodMinutes
	Daily = enuPeriodDaily
	Daily_1 = enuPeriodDaily
	EndOfDay = enuPeriodDaily
	avDaily = enuPeriodDaily
	pdDay = enuPeriodDaily
	Weekly = enuPeriodWeekly
	EndOfWeek = enuPeriodWeekly
	Monthly = enuPeriodMonthly
	Quarterly = enuPeriodQuarterly
	''' <summary>
	''' The schedule values continue after Yearly at 7 to 9; every name from Unknown to Quarterly
	''' above is an alias of an existing period.
	''' </summary>
	EveryFiveMinutes = 7
	EveryHour = 8
	No_Periodic_Processing = 9
End Enum
