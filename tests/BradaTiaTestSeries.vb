Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' A price series of given bar dates for the BradaTia tests, with daily or weekly sessions
''' (weeks are dated by their Monday).
''' </summary>
Friend Class TestSeries
    Inherits OTVotingEngine2009.CDP

    Private ReadOnly madDates() As Date
    Private ReadOnly mnPeriodicity As enuPeriodicity
    Private ReadOnly moTradePeriod As TestTradePeriod

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal adDates() As Date)
        mnPeriodicity = nPeriodicity
        madDates = adDates
        moTradePeriod = New TestTradePeriod(nPeriodicity)
    End Sub

    Public Overrides ReadOnly Property [Date](ByVal nRec As Integer) As Date
        Get
            Return madDates(nRec)
        End Get
    End Property

    Public Overrides ReadOnly Property TradePeriodPC() As INSTradePeriodPC
        Get
            Return moTradePeriod
        End Get
    End Property

    Public Overrides ReadOnly Property NumRec() As Integer
        Get
            Return madDates.Length
        End Get
    End Property

    ''' <summary>
    ''' The last bar at or before dDate, or -1.
    ''' </summary>
    Public Overrides Function FindRecordByDate(ByVal dDate As Date) As Integer
        Return Array.FindLastIndex(madDates, Function(d) d <= dDate)
    End Function

    Public Overrides ReadOnly Property Periodicity() As enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public Overrides ReadOnly Property Compression() As Short
        Get
            Return 1
        End Get
    End Property

    Public Overrides ReadOnly Property Symbol() As String
        Get
            Return "TEST"
        End Get
    End Property

    Public Overrides ReadOnly Property Country() As String
        Get
            Return "US"
        End Get
    End Property

    Public Overrides ReadOnly Property Exchange() As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property SymbolType() As enuSymbolType
        Get
            Return enuSymbolType.enuSymbolTypeStock
        End Get
    End Property

    Public Overrides Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        Throw New NotImplementedException()
    End Function

    Public Overrides Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        Throw New NotImplementedException()
    End Function

End Class

''' <summary>
''' Daily or weekly sessions without holidays or time zones: what ConvertRecord calls.
''' </summary>
Friend Class TestTradePeriod
    Implements INSTradePeriodPC

    Private ReadOnly mnPeriodicity As enuPeriodicity

    Public Sub New(ByVal nPeriodicity As enuPeriodicity)
        mnPeriodicity = nPeriodicity
    End Sub

    ''' <summary>
    ''' The day, or the Monday of the week.
    ''' </summary>
    Public Function MakeTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeTradeDate
        If mnPeriodicity = enuPeriodicity.enuPeriodWeekly Then Return dDate.Date.AddDays(-((dDate.DayOfWeek + 6) Mod 7))
        Return dDate.Date
    End Function

    Public Function NextTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.NextTradeDate
        Return MakeTradeDate(dDate).AddDays(If(mnPeriodicity = enuPeriodicity.enuPeriodWeekly, 7, 1))
    End Function

    Public Function AdjustDailyDate(ByVal dDate As Date, ByVal bLocalTime As Boolean, ByRef dAdjustDate As Date) As Boolean Implements INSTradePeriodPC.AdjustDailyDate
        dAdjustDate = dDate
        Return True
    End Function

    Public Sub SetDP(ByVal oDP As CNSDPBase) Implements INSTradePeriodPC.SetDP
        Throw New NotImplementedException()
    End Sub
    Public ReadOnly Property Country() As String Implements INSTradePeriodPC.Country
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property Symbol() As String Implements INSTradePeriodPC.Symbol
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property Exchange() As String Implements INSTradePeriodPC.Exchange
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property Periodicity() As enuPeriodicity Implements INSTradePeriodPC.Periodicity
        Get
            Return mnPeriodicity
        End Get
    End Property
    Public ReadOnly Property Compression() As Short Implements INSTradePeriodPC.Compression
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property TickSize() As Double Implements INSTradePeriodPC.TickSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property PriceModifier() As Double Implements INSTradePeriodPC.PriceModifier
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property NumSessions() As Short Implements INSTradePeriodPC.NumSessions
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property NumDailySessions() As Short Implements INSTradePeriodPC.NumDailySessions
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Default Public ReadOnly Property SessionOpen(ByVal dWeekDate As Date, ByVal nSession As Short) As Date Implements INSTradePeriodPC.SessionOpen
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property SessionClose(ByVal dWeekDate As Date, ByVal nSession As Short) As Date Implements INSTradePeriodPC.SessionClose
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property SessionNumber(ByVal dDate As Date) As Short Implements INSTradePeriodPC.SessionNumber
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property AllSessions() As Boolean Implements INSTradePeriodPC.AllSessions
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property NumBarsPerYear() As Integer Implements INSTradePeriodPC.NumBarsPerYear
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public ReadOnly Property TimeZone() As enuNSTimeZone Implements INSTradePeriodPC.TimeZone
        Get
            Throw New NotImplementedException()
        End Get
    End Property
    Public Function ConvertTBOToDate(ByVal lTBO As Integer) As Date Implements INSTradePeriodPC.ConvertTBOToDate
        Throw New NotImplementedException()
    End Function
    Public Function ConvertDateToTBO(ByVal dDate As Date) As Integer Implements INSTradePeriodPC.ConvertDateToTBO
        Throw New NotImplementedException()
    End Function
    Public Function DateBarsAfter(ByVal dDate As Date, ByVal lNumBars As Integer) As Date Implements INSTradePeriodPC.DateBarsAfter
        Throw New NotImplementedException()
    End Function
    Public Function PrevTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.PrevTradeDate
        Throw New NotImplementedException()
    End Function
    Public Function NumTradeBarsBetween(ByVal dDate1 As Date, ByVal dDate2 As Date) As Integer Implements INSTradePeriodPC.NumTradeBarsBetween
        Throw New NotImplementedException()
    End Function
    Public Function ValidateDate(ByVal dDate As Date, ByRef dValidDate As Date, ByRef lTBO As Integer) As Boolean Implements INSTradePeriodPC.ValidateDate
        Throw New NotImplementedException()
    End Function
    Public Function InSession(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.InSession
        Throw New NotImplementedException()
    End Function
    Public Function MakeOpenDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeOpenDate
        Throw New NotImplementedException()
    End Function
    Public Function MakeCloseDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeCloseDate
        Throw New NotImplementedException()
    End Function
    Public Function DateTZLocalToExchange(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date Implements INSTradePeriodPC.DateTZLocalToExchange
        Throw New NotImplementedException()
    End Function
    Public Function DateTZExchangeToLocal(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date Implements INSTradePeriodPC.DateTZExchangeToLocal
        Throw New NotImplementedException()
    End Function
    Public Function IsDuringDST(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsDuringDST
        Throw New NotImplementedException()
    End Function
    Public Function IsValidDate(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsValidDate
        Throw New NotImplementedException()
    End Function
    Public Function IsHoliday(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsHoliday
        Throw New NotImplementedException()
    End Function
    Public Sub GetDateBounds(ByRef pdMinDate As Date, ByRef pdMaxDate As Date) Implements INSTradePeriodPC.GetDateBounds
        Throw New NotImplementedException()
    End Sub
    Public Function AdjustDateDST(ByVal dDate As Date, ByVal bReverse As Boolean) As Date Implements INSTradePeriodPC.AdjustDateDST
        Throw New NotImplementedException()
    End Function

End Class
