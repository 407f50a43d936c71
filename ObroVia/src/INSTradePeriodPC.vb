' Describes the trading calendar for one symbol at a given periodicity and compression. It covers
' sessions per week date, stepping between trade dates, conversion between dates and TBO integers,
' and adjustment between local and exchange time zones. SetDP attaches a data object of the
' concrete CNSDPBase class, unlike the interface types the other members use.
Imports System.Runtime.InteropServices

<Guid("23E4A206-ECDD-4E7F-83C2-A6994EA3F95D")>
Public Interface INSTradePeriodPC
    Sub SetDP(ByVal oDP As CNSDPBase)
    ReadOnly Property Country() As String
    ReadOnly Property Symbol() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ReadOnly Property TickSize() As Double
    ReadOnly Property PriceModifier() As Double
    ReadOnly Property NumSessions() As Short
    ReadOnly Property NumDailySessions() As Short
    ''' <summary>
    ''' SessionOpen is the Default property, so oTP(dWeekDate, 1) reads as
    ''' oTP.SessionOpen(dWeekDate, 1). SessionClose takes the same two arguments.
    ''' </summary>
    Default ReadOnly Property SessionOpen(ByVal dWeekDate As Date, ByVal nSession As Short) As Date
    ReadOnly Property SessionClose(ByVal dWeekDate As Date, ByVal nSession As Short) As Date
    ReadOnly Property SessionNumber(ByVal dDate As Date) As Short  'Returns -1 if date is out of all sessions
    ReadOnly Property AllSessions() As Boolean
    ReadOnly Property NumBarsPerYear() As Integer
    ReadOnly Property TimeZone() As enuNSTimeZone
    Function MakeTradeDate(ByVal dDate As Date) As Date
    Function ConvertTBOToDate(ByVal lTBO As Integer) As Date
    Function ConvertDateToTBO(ByVal dDate As Date) As Integer
    Function DateBarsAfter(ByVal dDate As Date, ByVal lNumBars As Integer) As Date
    Function PrevTradeDate(ByVal dDate As Date) As Date
    Function NextTradeDate(ByVal dDate As Date) As Date
    Function NumTradeBarsBetween(ByVal dDate1 As Date, ByVal dDate2 As Date) As Integer
    ''' <summary>
    ''' The Boolean result comes with two ByRef outputs, the validated date and its TBO number, so
    ''' one call yields both.
    ''' </summary>
    Function ValidateDate(ByVal dDate As Date, ByRef dValidDate As Date, ByRef lTBO As Integer) As Boolean
    Function InSession(ByVal dDate As Date) As Boolean
    Function MakeOpenDate(ByVal dDate As Date) As Date
    Function MakeCloseDate(ByVal dDate As Date) As Date
    Function DateTZLocalToExchange(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date
    Function DateTZExchangeToLocal(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date
    Function IsDuringDST(ByVal dDate As Date) As Boolean
    ''' <summary>
    ''' Like ValidateDate, this returns a Boolean and places the adjusted date in a ByRef output.
    ''' </summary>
    Function AdjustDailyDate(ByVal dDate As Date, ByVal bLocalTime As Boolean, ByRef dAdjustDate As Date) As Boolean
    Function IsValidDate(ByVal dDate As Date) As Boolean
    Function IsHoliday(ByVal dDate As Date) As Boolean
    ''' <summary>
    ''' Both bounds are ByRef outputs, and the Sub returns nothing.
    ''' </summary>
    Sub GetDateBounds(ByRef pdMinDate As Date, ByRef pdMaxDate As Date)
    Function AdjustDateDST(ByVal dDate As Date, ByVal bReverse As Boolean) As Date

End Interface
