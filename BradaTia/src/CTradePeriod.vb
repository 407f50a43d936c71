Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The trading sessions of a symbol for one periodicity and compression, on the default
''' calendar: one session each weekday from 9:30 to 16:00 exchange time, no holidays. A bar is
''' dated by its opening time: a minute bar by its first minute (bars of n minutes start at the
''' open and every n minutes after, the last one ending at the close), a daily bar by its day's
''' open, a weekly bar by the open of its Monday, a monthly, quarterly or yearly bar by the open of
''' its first weekday. Ticks fall on a one-second grid. A time outside the sessions belongs to
''' the last bar of the session before it. The TBO numbers the bars without gaps: bar 0 is the
''' first bar of Monday 1 January 1900. No time-zone data is held: exchange and local time are
''' the same, and there is no daylight saving.
''' </summary>
Public Class CTradePeriod
    Implements INSTradePeriodPC

    Private Shared ReadOnly mdEpoch As Date = #1/1/1900#
    Private Const SESSION_OPEN As Integer = 34200    ' 9:30, in seconds from midnight
    Private Const SESSION_CLOSE As Integer = 57600   ' 16:00
    Private Const DAYS_PER_YEAR As Integer = 260     ' weekdays in 52 weeks

    Private ReadOnly msSymbol As String
    Private ReadOnly msCountry As String
    Private ReadOnly msExchange As String
    Private ReadOnly mnPeriodicity As enuPeriodicity
    Private ReadOnly mnCompression As Short
    Private ReadOnly mnTimeZone As enuNSTimeZone
    ' The compression the bars are built with: a compression below 1 counts as 1.
    Private ReadOnly mnCount As Integer
    ' Minutes and ticks: the bar length in seconds and the bars of one session.
    Private ReadOnly mnBarSeconds As Integer
    Private ReadOnly mnBarsPerDay As Integer
    ' Monthly and longer: the months of one bar.
    Private ReadOnly mnMonths As Integer

    Friend Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nTimeZone As enuNSTimeZone)
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        mnTimeZone = nTimeZone
        mnCount = Math.Max(CInt(nCompression), 1)
        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodTicks : mnBarSeconds = 1
            Case enuPeriodicity.enuPeriodMinutes : mnBarSeconds = 60 * mnCount
            Case enuPeriodicity.enuPeriodDaily, enuPeriodicity.enuPeriodWeekly
            Case enuPeriodicity.enuPeriodMonthly : mnMonths = mnCount
            Case enuPeriodicity.enuPeriodQuarterly : mnMonths = 3 * mnCount
            Case enuPeriodicity.enuPeriodYearly : mnMonths = 12 * mnCount
            Case Else : Throw New NotSupportedException("No trading sessions for periodicity " & nPeriodicity & ".")
        End Select
        If mnBarSeconds > 0 Then mnBarsPerDay = CInt(Math.Ceiling((SESSION_CLOSE - SESSION_OPEN) / mnBarSeconds))
    End Sub

    Private ReadOnly Property IsIntraday() As Boolean
        Get
            Return mnBarSeconds > 0
        End Get
    End Property

#Region " Calendar "

    Private Shared Function IsTradingDay(ByVal dDate As Date) As Boolean
        Return dDate.DayOfWeek <> DayOfWeek.Saturday AndAlso dDate.DayOfWeek <> DayOfWeek.Sunday
    End Function

    ''' <summary>
    ''' The number of the trading day on or before dDate's day (a weekend gives its Friday); day 0
    ''' is the epoch.
    ''' </summary>
    Private Shared Function DayIndex(ByVal dDate As Date) As Integer
        Dim nDays As Integer = CInt(Math.Floor((dDate.Date - mdEpoch).TotalDays))
        Dim nWeek As Integer = CInt(Math.Floor(nDays / 7))
        Return nWeek * 5 + Math.Min(nDays - nWeek * 7, 4)
    End Function

    Private Shared Function DayOfIndex(ByVal nDay As Integer) As Date
        Dim nWeek As Integer = CInt(Math.Floor(nDay / 5))
        Return mdEpoch.AddDays(nWeek * 7 + nDay - nWeek * 5)
    End Function

    ''' <summary>
    ''' The trading day of the last session opened at or before dDate, and how many seconds into
    ''' it dDate lies; a time after that session's close counts as its last second.
    ''' </summary>
    Private Shared Function SessionDay(ByVal dDate As Date, ByRef nSeconds As Integer) As Integer
        Dim nDay As Integer = DayIndex(dDate)
        Dim nTime As Integer = CInt(Math.Floor(dDate.TimeOfDay.TotalSeconds))

        If IsTradingDay(dDate) AndAlso nTime >= SESSION_OPEN Then
            nSeconds = Math.Min(nTime, SESSION_CLOSE - 1) - SESSION_OPEN
            Return nDay
        End If
        ' Before the open the day's session has not started yet, so the one before it applies.
        If IsTradingDay(dDate) Then nDay -= 1
        nSeconds = SESSION_CLOSE - SESSION_OPEN - 1
        Return nDay
    End Function

    ''' <summary>
    ''' The trading day a daily or longer bar starts on.
    ''' </summary>
    Private Function FirstDayOfBar(ByVal lTBO As Integer) As Integer
        Select Case mnPeriodicity
            Case enuPeriodicity.enuPeriodDaily : Return lTBO * mnCount
            Case enuPeriodicity.enuPeriodWeekly : Return lTBO * mnCount * 5
            Case Else
                Dim dFirst As Date = mdEpoch.AddMonths(lTBO * mnMonths)
                Return DayIndex(dFirst) + If(IsTradingDay(dFirst), 0, 1)
        End Select
    End Function

#End Region

#Region " Bars "

    ''' <summary>
    ''' The bar of dDate, or of the last session before it when dDate is outside the sessions.
    ''' </summary>
    Public Function ConvertDateToTBO(ByVal dDate As Date) As Integer Implements INSTradePeriodPC.ConvertDateToTBO
        Dim nSeconds As Integer
        Dim nDay As Integer = SessionDay(dDate, nSeconds)

        Select Case mnPeriodicity
            Case enuPeriodicity.enuPeriodTicks, enuPeriodicity.enuPeriodMinutes
                Return CInt(CLng(nDay) * mnBarsPerDay + nSeconds \ mnBarSeconds)
            Case enuPeriodicity.enuPeriodDaily
                Return CInt(Math.Floor(nDay / mnCount))
            Case enuPeriodicity.enuPeriodWeekly
                Return CInt(Math.Floor(nDay / (5 * mnCount)))
            Case Else
                Dim dDay As Date = DayOfIndex(nDay)
                Return CInt(Math.Floor(((dDay.Year - mdEpoch.Year) * 12 + dDay.Month - 1) / mnMonths))
        End Select
    End Function

    ''' <summary>
    ''' The opening time of bar lTBO.
    ''' </summary>
    Public Function ConvertTBOToDate(ByVal lTBO As Integer) As Date Implements INSTradePeriodPC.ConvertTBOToDate
        If IsIntraday Then
            Dim nDay As Integer = CInt(Math.Floor(lTBO / mnBarsPerDay))
            Return DayOfIndex(nDay).AddSeconds(SESSION_OPEN + CDbl(lTBO - nDay * mnBarsPerDay) * mnBarSeconds)
        End If
        Return DayOfIndex(FirstDayOfBar(lTBO)).AddSeconds(SESSION_OPEN)
    End Function

    ''' <summary>
    ''' The date of the bar dDate falls in: its opening time. 10:07 gives 10:05 for 5-minute bars,
    ''' 9:30 of that day for daily bars; 17:00 gives the session's last bar.
    ''' </summary>
    Public Function MakeTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeTradeDate
        Return ConvertTBOToDate(ConvertDateToTBO(dDate))
    End Function

    Public Function MakeOpenDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeOpenDate
        Return MakeTradeDate(dDate)
    End Function

    ''' <summary>
    ''' When the bar of dDate ends: the next bar's start, or the close of the bar's last session.
    ''' </summary>
    Public Function MakeCloseDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeCloseDate
        Dim lTBO As Integer = ConvertDateToTBO(dDate)

        If IsIntraday Then
            Dim dOpen As Date = ConvertTBOToDate(lTBO)
            Dim dEnd As Date = dOpen.AddSeconds(mnBarSeconds)
            Return If(dEnd < dOpen.Date.AddSeconds(SESSION_CLOSE), dEnd, dOpen.Date.AddSeconds(SESSION_CLOSE))
        End If
        Return DayOfIndex(FirstDayOfBar(lTBO + 1) - 1).AddSeconds(SESSION_CLOSE)
    End Function

    Public Function DateBarsAfter(ByVal dDate As Date, ByVal lNumBars As Integer) As Date Implements INSTradePeriodPC.DateBarsAfter
        Return ConvertTBOToDate(ConvertDateToTBO(dDate) + lNumBars)
    End Function

    Public Function NextTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.NextTradeDate
        Return DateBarsAfter(dDate, 1)
    End Function

    Public Function PrevTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.PrevTradeDate
        Return DateBarsAfter(dDate, -1)
    End Function

    Public Function NumTradeBarsBetween(ByVal dDate1 As Date, ByVal dDate2 As Date) As Integer Implements INSTradePeriodPC.NumTradeBarsBetween
        Return ConvertDateToTBO(dDate2) - ConvertDateToTBO(dDate1)
    End Function

    ''' <summary>
    ''' False for a date outside GetDateBounds, a minute or tick outside the sessions, or a daily
    ''' bar's day without a session; dValidDate and lTBO are then left alone. A daily or longer
    ''' bar is placed by its day alone, whatever its time.
    ''' </summary>
    Public Function ValidateDate(ByVal dDate As Date, ByRef dValidDate As Date, ByRef lTBO As Integer) As Boolean Implements INSTradePeriodPC.ValidateDate
        Dim dMin, dMax As Date

        GetDateBounds(dMin, dMax)
        If dDate < dMin OrElse dDate > dMax Then Return False
        If IsIntraday Then
            If Not InSession(dDate) Then Return False
        Else
            If mnPeriodicity = enuPeriodicity.enuPeriodDaily AndAlso Not IsTradingDay(dDate) Then Return False
            dDate = dDate.Date.AddSeconds(SESSION_OPEN)
        End If
        lTBO = ConvertDateToTBO(dDate)
        dValidDate = ConvertTBOToDate(lTBO)
        Return True
    End Function

    Public Function IsValidDate(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsValidDate
        Return ValidateDate(dDate, Nothing, 0)
    End Function

    ''' <summary>
    ''' A bar's day as this trade period dates it: the day's session open. False when the day has
    ''' no session, unless the bars are weekly or longer (ValidateDate places such a day in its
    ''' week or month).
    ''' </summary>
    Public Function AdjustDailyDate(ByVal dDate As Date, ByVal bLocalTime As Boolean, ByRef dAdjustDate As Date) As Boolean Implements INSTradePeriodPC.AdjustDailyDate
        dAdjustDate = dDate.Date.AddSeconds(SESSION_OPEN)
        Return IsTradingDay(dDate) OrElse mnPeriodicity >= enuPeriodicity.enuPeriodWeekly
    End Function

    ''' <summary>
    ''' The TBOs of the bars between these dates fit in an Integer even for ticks.
    ''' </summary>
    Public Sub GetDateBounds(ByRef pdMinDate As Date, ByRef pdMaxDate As Date) Implements INSTradePeriodPC.GetDateBounds
        pdMinDate = mdEpoch
        pdMaxDate = #12/31/2099 11:59:59 PM#
    End Sub

    Public ReadOnly Property NumBarsPerYear() As Integer Implements INSTradePeriodPC.NumBarsPerYear
        Get
            Select Case mnPeriodicity
                Case enuPeriodicity.enuPeriodTicks, enuPeriodicity.enuPeriodMinutes : Return DAYS_PER_YEAR * mnBarsPerDay
                Case enuPeriodicity.enuPeriodDaily : Return Math.Max(DAYS_PER_YEAR \ mnCount, 1)
                Case enuPeriodicity.enuPeriodWeekly : Return Math.Max(52 \ mnCount, 1)
                Case Else : Return Math.Max(12 \ mnMonths, 1)
            End Select
        End Get
    End Property

#End Region

#Region " Sessions "

    ''' <summary>
    ''' False: only the regular session is held, so ticks outside it are not bars.
    ''' </summary>
    Public ReadOnly Property AllSessions() As Boolean Implements INSTradePeriodPC.AllSessions
        Get
            Return False
        End Get
    End Property

    Public Function InSession(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.InSession
        Dim dTime As Double = dDate.TimeOfDay.TotalSeconds
        Return IsTradingDay(dDate) AndAlso dTime >= SESSION_OPEN AndAlso dTime < SESSION_CLOSE
    End Function

    ''' <summary>
    ''' The sessions of a week, numbered from 0 (Monday) to 4 (Friday).
    ''' </summary>
    Public ReadOnly Property NumSessions() As Short Implements INSTradePeriodPC.NumSessions
        Get
            Return 5
        End Get
    End Property

    Public ReadOnly Property NumDailySessions() As Short Implements INSTradePeriodPC.NumDailySessions
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property SessionNumber(ByVal dDate As Date) As Short Implements INSTradePeriodPC.SessionNumber
        Get
            Return If(InSession(dDate), CShort((dDate.DayOfWeek + 6) Mod 7), -1S)
        End Get
    End Property

    ''' <summary>
    ''' The open of session nSession of dWeekDate's week.
    ''' </summary>
    Default Public ReadOnly Property SessionOpen(ByVal dWeekDate As Date, ByVal nSession As Short) As Date Implements INSTradePeriodPC.SessionOpen
        Get
            Return dWeekDate.Date.AddDays(nSession - (dWeekDate.DayOfWeek + 6) Mod 7).AddSeconds(SESSION_OPEN)
        End Get
    End Property

    Public ReadOnly Property SessionClose(ByVal dWeekDate As Date, ByVal nSession As Short) As Date Implements INSTradePeriodPC.SessionClose
        Get
            Return SessionOpen(dWeekDate, nSession).AddSeconds(SESSION_CLOSE - SESSION_OPEN)
        End Get
    End Property

    ''' <summary>
    ''' No holidays are held: every weekday trades.
    ''' </summary>
    Public Function IsHoliday(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsHoliday
        Return False
    End Function

    ''' <summary>
    ''' A daily series registers itself here; the default calendar learns nothing from it.
    ''' </summary>
    Public Sub SetDP(ByVal oDP As CNSDPBase) Implements INSTradePeriodPC.SetDP
    End Sub

#End Region

#Region " Time zone (none held: exchange time is local time) "

    Public ReadOnly Property TimeZone() As enuNSTimeZone Implements INSTradePeriodPC.TimeZone
        Get
            Return mnTimeZone
        End Get
    End Property

    Public Function DateTZLocalToExchange(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date Implements INSTradePeriodPC.DateTZLocalToExchange
        Return dDate
    End Function

    Public Function DateTZExchangeToLocal(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date Implements INSTradePeriodPC.DateTZExchangeToLocal
        Return dDate
    End Function

    Public Function IsDuringDST(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsDuringDST
        Return False
    End Function

    Public Function AdjustDateDST(ByVal dDate As Date, ByVal bReverse As Boolean) As Date Implements INSTradePeriodPC.AdjustDateDST
        Return dDate
    End Function

#End Region

#Region " Symbol "

    Public ReadOnly Property Symbol() As String Implements INSTradePeriodPC.Symbol
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String Implements INSTradePeriodPC.Country
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String Implements INSTradePeriodPC.Exchange
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property Periodicity() As enuPeriodicity Implements INSTradePeriodPC.Periodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short Implements INSTradePeriodPC.Compression
        Get
            Return mnCompression
        End Get
    End Property

    ''' <summary>
    ''' A cent: no symbol data is held.
    ''' </summary>
    Public ReadOnly Property TickSize() As Double Implements INSTradePeriodPC.TickSize
        Get
            Return 0.01
        End Get
    End Property

    ''' <summary>
    ''' Prices are used as quoted.
    ''' </summary>
    Public ReadOnly Property PriceModifier() As Double Implements INSTradePeriodPC.PriceModifier
        Get
            Return 1
        End Get
    End Property

#End Region

End Class
