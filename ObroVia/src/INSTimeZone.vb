' Describes one time zone through its identifier and its bias values. It converts dates to or from
' another INSTimeZone, with bUseDST choosing whether daylight-saving handling applies.
' DateInDaylightRange tests a single date.
Imports System.Runtime.InteropServices

<Guid("5B8723E0-0A6D-4d8c-B801-297A2FF208D2")>
Public Interface INSTimeZone

    ReadOnly Property Id() As enuNSTimeZone
    Function DateInDaylightRange(ByVal dDate As Date) As Boolean
    ReadOnly Property Bias() As Double
    ReadOnly Property StandardBias() As Double
    ReadOnly Property DaylightBias() As Double
    ReadOnly Property DiffGMT() As Double
    Function ConvertDateFrom(ByVal dDate As Date, ByVal oTimeZoneFrom As INSTimeZone, ByVal bUseDST As Boolean) As Date
    Function ConvertDateTo(ByVal dDate As Date, ByVal oTimeZoneTo As INSTimeZone, ByVal bUseDST As Boolean) As Date

End Interface
