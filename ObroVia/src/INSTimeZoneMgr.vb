' Maps enuNSTimeZone identifiers to INSTimeZone objects and converts dates between zones or to and
' from UTC. TimeZone is the Default property, so oMgr(nId) reads the same as oMgr.TimeZone(nId).
Imports System.Runtime.InteropServices

<Guid("A77739B2-C70E-466C-B901-AF54436A923F")>
Public Interface INSTimeZoneMgr

    Property SystemTimeZone() As enuNSTimeZone
    Default ReadOnly Property TimeZone(ByVal nTZId As enuNSTimeZone) As INSTimeZone
    Function ConvertDate(ByVal dDate As Date, ByVal nTZFrom As enuNSTimeZone, ByVal nTZTo As enuNSTimeZone, _
        ByVal bUseDST As Boolean) As Date
    Function ConvertDateToUTC(ByVal dTZDate As Date, ByVal nTZFrom As enuNSTimeZone, ByVal bUseDST As Boolean) As Date
    Function ConvertDateFromUTC(ByVal dUTCDate As Date, ByVal nTZTo As enuNSTimeZone, ByVal bUseDST As Boolean) As Date

    Function GetTimeZoneDisplayName(nTimeZoneId As enuNSTimeZone) As String

End Interface
