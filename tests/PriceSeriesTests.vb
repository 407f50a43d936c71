Imports Xunit
Imports ObroVia
Imports OTVotingEngine2009
Imports OTIndi2009
Imports OTRTStocksStrategy2009

''' <summary>
''' A trade period that trades around the clock: a bar of nCompression minutes ends on the next
''' multiple of nCompression minutes, a daily or weekly bar is dated by its day, and the TBO counts
''' bars from 1 January 2000.
''' </summary>
Friend Class ClockTradePeriod
    Implements INSTradePeriodPC

    Private ReadOnly mnPeriodicity As enuPeriodicity
    Private ReadOnly mnCompression As Short
    Private Shared ReadOnly mdEpoch As New Date(2000, 1, 1)

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
    End Sub

    Public Function MakeTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeTradeDate
        If mnPeriodicity <> enuPeriodicity.Intraday Then Return dDate.Date
        Dim nMinutes As Long = CLng(Math.Ceiling((dDate - mdEpoch).TotalMinutes / mnCompression)) * mnCompression
        Return mdEpoch.AddMinutes(nMinutes)
    End Function

    Public Function ConvertDateToTBO(ByVal dDate As Date) As Integer Implements INSTradePeriodPC.ConvertDateToTBO
        If mnPeriodicity = enuPeriodicity.Intraday Then Return CInt((dDate - mdEpoch).TotalMinutes / mnCompression)
        If mnPeriodicity = enuPeriodicity.Weekly Then Return CInt(Math.Floor((dDate - mdEpoch).TotalDays / 7))
        Return CInt((dDate.Date - mdEpoch).TotalDays)
    End Function

    Public Function ValidateDate(ByVal dDate As Date, ByRef dValidDate As Date, ByRef lTBO As Integer) As Boolean Implements INSTradePeriodPC.ValidateDate
        dValidDate = MakeTradeDate(dDate)
        lTBO = ConvertDateToTBO(dValidDate)
        Return True
    End Function

    Public Function AdjustDailyDate(ByVal dDate As Date, ByVal bLocalTime As Boolean, ByRef dAdjustDate As Date) As Boolean Implements INSTradePeriodPC.AdjustDailyDate
        dAdjustDate = dDate.Date
        Return True
    End Function

    Public ReadOnly Property AllSessions() As Boolean Implements INSTradePeriodPC.AllSessions
        Get
            Return True
        End Get
    End Property

    Public Function InSession(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.InSession
        Return True
    End Function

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

    Public ReadOnly Property TickSize() As Double Implements INSTradePeriodPC.TickSize
        Get
            Return 0.01
        End Get
    End Property

    Public Sub SetDP(ByVal oDP As CNSDPBase) Implements INSTradePeriodPC.SetDP
    End Sub

    Public ReadOnly Property Country() As String Implements INSTradePeriodPC.Country
        Get
            Return "US"
        End Get
    End Property

    Public ReadOnly Property Symbol() As String Implements INSTradePeriodPC.Symbol
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Exchange() As String Implements INSTradePeriodPC.Exchange
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property PriceModifier() As Double Implements INSTradePeriodPC.PriceModifier
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property NumSessions() As Short Implements INSTradePeriodPC.NumSessions
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property NumDailySessions() As Short Implements INSTradePeriodPC.NumDailySessions
        Get
            Return 1
        End Get
    End Property

    Default Public ReadOnly Property SessionOpen(ByVal dWeekDate As Date, ByVal nSession As Short) As Date Implements INSTradePeriodPC.SessionOpen
        Get
            Return dWeekDate.Date
        End Get
    End Property

    Public ReadOnly Property SessionClose(ByVal dWeekDate As Date, ByVal nSession As Short) As Date Implements INSTradePeriodPC.SessionClose
        Get
            Return dWeekDate.Date.AddDays(1)
        End Get
    End Property

    Public ReadOnly Property SessionNumber(ByVal dDate As Date) As Short Implements INSTradePeriodPC.SessionNumber
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property NumBarsPerYear() As Integer Implements INSTradePeriodPC.NumBarsPerYear
        Get
            Return 365
        End Get
    End Property

    Public ReadOnly Property TimeZone() As enuNSTimeZone Implements INSTradePeriodPC.TimeZone
        Get
            Return Nothing
        End Get
    End Property

    Public Function ConvertTBOToDate(ByVal lTBO As Integer) As Date Implements INSTradePeriodPC.ConvertTBOToDate
        If mnPeriodicity = enuPeriodicity.Intraday Then Return mdEpoch.AddMinutes(CDbl(lTBO) * mnCompression)
        Return mdEpoch.AddDays(lTBO)
    End Function

    Public Function DateBarsAfter(ByVal dDate As Date, ByVal lNumBars As Integer) As Date Implements INSTradePeriodPC.DateBarsAfter
        Return ConvertTBOToDate(ConvertDateToTBO(dDate) + lNumBars)
    End Function

    Public Function PrevTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.PrevTradeDate
        Return DateBarsAfter(dDate, -1)
    End Function

    Public Function NextTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.NextTradeDate
        Return DateBarsAfter(dDate, 1)
    End Function

    Public Function NumTradeBarsBetween(ByVal dDate1 As Date, ByVal dDate2 As Date) As Integer Implements INSTradePeriodPC.NumTradeBarsBetween
        Return ConvertDateToTBO(dDate2) - ConvertDateToTBO(dDate1)
    End Function

    Public Function MakeOpenDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeOpenDate
        Return dDate
    End Function

    Public Function MakeCloseDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeCloseDate
        Return dDate
    End Function

    Public Function DateTZLocalToExchange(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date Implements INSTradePeriodPC.DateTZLocalToExchange
        Return dDate
    End Function

    Public Function DateTZExchangeToLocal(ByVal dDate As Date, ByVal bUseDST As Boolean) As Date Implements INSTradePeriodPC.DateTZExchangeToLocal
        Return dDate
    End Function

    Public Function IsDuringDST(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsDuringDST
        Return False
    End Function

    Public Function IsValidDate(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsValidDate
        Return True
    End Function

    Public Function IsHoliday(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsHoliday
        Return False
    End Function

    Public Sub GetDateBounds(ByRef pdMinDate As Date, ByRef pdMaxDate As Date) Implements INSTradePeriodPC.GetDateBounds
        pdMinDate = Date.MinValue
        pdMaxDate = Date.MaxValue
    End Sub

    Public Function AdjustDateDST(ByVal dDate As Date, ByVal bReverse As Boolean) As Date Implements INSTradePeriodPC.AdjustDateDST
        Return dDate
    End Function

End Class

Public Class PriceSeriesTests

    Private Shared ReadOnly mdDay0 As New Date(2009, 3, 2)

    Private Shared Function NewDP(ByVal nPeriodicity As enuPeriodicity, Optional ByVal nCompression As Short = 1, Optional ByVal sSymbol As String = "ABC") As CDP
        Dim oDP As New CDP
        oDP.Initialize(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, nPeriodicity, nCompression, New ClockTradePeriod(nPeriodicity, nCompression), Nothing, Nothing, Nothing)
        Return oDP
    End Function

    ''' <summary>
    ''' A daily series whose bars all have the given open, high, low and close.
    ''' </summary>
    Private Shared Function DailyDP(ByVal afBars(,) As Single) As CDP
        Dim oDP As CDP = NewDP(enuPeriodicity.Daily)
        For nBar As Integer = 0 To afBars.GetUpperBound(0)
            oDP.AddBar(mdDay0.AddDays(nBar), nBar, afBars(nBar, 0), afBars(nBar, 1), afBars(nBar, 2), afBars(nBar, 3), 1000, 0, False)
        Next
        Return oDP
    End Function

    <Fact>
    Public Sub BarsAddedAreFoundByDate()
        Dim oDP As CDP = DailyDP(New Single(,) {{10, 11, 9, 10}, {10, 12, 9, 11}, {11, 13, 10, 12}, {12, 14, 11, 13}})
        oDP.AddBar(mdDay0.AddDays(3), 3, 12, 15, 11, 14, 500, 0, True)

        Assert.Equal(4, oDP.NumRec)
        Assert.Equal(2, oDP.FindRecordByDate(mdDay0.AddDays(2)))
        Assert.Equal(mdDay0.AddDays(2), oDP.Date(2))
        Assert.Equal(12.0F, oDP.Close(2))
        ' A date between bars finds the bar before it; one before the first bar finds none.
        Assert.Equal(1, oDP.FindRecordByDate(mdDay0.AddDays(1).AddHours(12)))
        Assert.Equal(-1, oDP.FindRecordByDate(mdDay0.AddDays(-1)))
        ' The last-bar update replaced the prices of the last bar.
        Assert.Equal(14.0F, oDP.Close(3))
        Assert.Equal(15.0F, oDP.ArrHigh()(3))
    End Sub

    <Fact>
    Public Sub TicksBecomeBarsOfTheCompression()
        Dim oDP As CDP = NewDP(enuPeriodicity.Intraday, 5)
        Dim dStart As Date = mdDay0.AddHours(10)
        Dim adTimes() As Date = {dStart.AddMinutes(1), dStart.AddMinutes(3), dStart.AddMinutes(4), dStart.AddMinutes(6), dStart.AddMinutes(9)}
        Dim afPrices() As Single = {100, 102, 99, 101, 103}
        Dim afVolume() As Single = {10, 20, 30, 40, 50}

        Assert.Equal(2, oDP.ProcessTicks(adTimes, afPrices, afVolume, 5))

        Assert.Equal(2, oDP.NumRec)
        Assert.Equal(dStart.AddMinutes(5), oDP.Date(0))
        Assert.Equal(dStart.AddMinutes(10), oDP.Date(1))
        Assert.Equal(New Single() {100, 102, 99, 99, 60}, New Single() {oDP.Open(0), oDP.High(0), oDP.Low(0), oDP.Close(0), oDP.Volume(0)})
        Assert.Equal(New Single() {101, 103, 101, 103, 90}, New Single() {oDP.Open(1), oDP.High(1), oDP.Low(1), oDP.Close(1), oDP.Volume(1)})
    End Sub

    <Fact>
    Public Sub ProcessDPSmoothsASpike()
        Dim oDP As CDP = DailyDP(New Single(,) {{95, 100, 90, 95}, {96, 200, 94, 200}, {97, 105, 95, 100}, {99, 106, 96, 101}})

        oDP.ProcessDP(False, True, 0, False)

        ' The spike's high falls back to the previous high and its close to its own open.
        Assert.Equal(100.0F, oDP.High(1))
        Assert.Equal(96.0F, oDP.Close(1))
        Assert.Equal(105.0F, oDP.High(2))
    End Sub

    <Fact>
    Public Sub SpreadOfTwoSymbolsOnTheirCommonWeeks()
        Dim oDP1 As CDP = NewDP(enuPeriodicity.Weekly, 1, "AAA")
        Dim oDP2 As CDP = NewDP(enuPeriodicity.Weekly, 1, "BBB")
        For nWeek As Integer = 0 To 5
            oDP1.AddBar(mdDay0.AddDays(7 * nWeek), nWeek, 110 + nWeek, 112 + nWeek, 108 + nWeek, 111 + nWeek, 1000, 0, False)
            oDP2.AddBar(mdDay0.AddDays(7 * (nWeek + 1)), nWeek + 1, 100 + nWeek, 101 + nWeek, 99 + nWeek, 100 + nWeek, 400, 0, False)
        Next

        ' Operator 2 is A - B.
        Dim oSpread As IOTDP = CDP.CreateSpreadDP(oDP1, oDP2, "AAA-BBB", enuSymbolType.Spread, enuPeriodicity.Weekly, 2, 1, 1, Nothing)

        Assert.Equal(5, oSpread.NumRec)
        Assert.Equal(mdDay0.AddDays(7), oSpread.Date(0))
        Assert.Equal(mdDay0.AddDays(35), oSpread.Date(4))
        ' Week 1: A closes 112, B closes 100.
        Assert.Equal(12.0F, oSpread.Close(0))
        Assert.Equal(600.0F, oSpread.Volume(0))
        Assert.Equal("AAA-BBB", oSpread.Symbol)
    End Sub

    <Fact>
    Public Sub IndicatorsRefuseABadPeriod()
        Dim oWillR As New CWILLR
        Dim oZeroLag As New CZeroLagExpMovAvg
        Dim sError As String = ""

        oWillR.ParameterValue(0) = 1
        Assert.False(oWillR.ValidParameters(sError))
        Assert.Equal("Periods cannot be less than two (2).", sError)
        oWillR.ParameterValue(0) = 2
        Assert.True(oWillR.ValidParameters(sError))

        oZeroLag.ParameterValue(0) = 0
        Assert.False(oZeroLag.ValidParameters(sError))
        Assert.Equal("Periods cannot be less than one (1).", sError)
    End Sub

    <Fact>
    Public Sub IndicatorsFillTheEntryFilterData()
        Dim afBars(19, 3) As Single
        For nBar As Integer = 0 To 19
            afBars(nBar, 0) = 50 : afBars(nBar, 1) = 52 : afBars(nBar, 2) = 48 : afBars(nBar, 3) = 51
        Next
        Dim oDP As CDP = DailyDP(afBars)
        Dim oWillR As New CWILLR
        Dim oZeroLag As New CZeroLagExpMovAvg
        Dim afLong() As Single = Nothing, afShort() As Single = Nothing
        Dim bSeparate As Boolean = True

        oWillR.ParameterValue(0) = 5
        Assert.True(oWillR.GetEntryFilterData(oDP, New CIndicatorLib(), afLong, afShort, bSeparate))
        ' Close 51 in a 48 to 52 range is 25% below the high: -25.
        Assert.Equal(-25.0F, afLong(19), 3)
        Assert.Same(afLong, afShort)
        Assert.False(bSeparate)

        oZeroLag.ParameterValue(0) = 4
        Assert.True(oZeroLag.GetEntryFilterData(oDP, New CIndicatorLib(), afLong, afShort, bSeparate))
        Assert.Equal(51.0F, afLong(19), 3)
        Assert.Same(afLong, afShort)
    End Sub

    <Fact>
    Public Sub RTFiltersFlagAGapAndMeasureRangeToVolatility()
        ' Twenty quiet bars of range 2 (bar 16 opens 1 above the close before it, less than twice
        ' the ATR), a bar opening at 105 after a close of 100, then bars that take the twelve-bar
        ' window from a low of 100 to a high of 110, every bar of range 2.
        Dim afBars(31, 3) As Single
        For nBar As Integer = 0 To 31
            Select Case nBar
                Case Is < 16, 17 To 19 : afBars(nBar, 0) = 100 : afBars(nBar, 1) = 101 : afBars(nBar, 2) = 99 : afBars(nBar, 3) = 100
                Case 16 : afBars(nBar, 0) = 101 : afBars(nBar, 1) = 101 : afBars(nBar, 2) = 99 : afBars(nBar, 3) = 100
                Case 20 : afBars(nBar, 0) = 105 : afBars(nBar, 1) = 106 : afBars(nBar, 2) = 104 : afBars(nBar, 3) = 105
                Case 21 : afBars(nBar, 0) = 101 : afBars(nBar, 1) = 102 : afBars(nBar, 2) = 100 : afBars(nBar, 3) = 101
                Case Else : afBars(nBar, 0) = 109 : afBars(nBar, 1) = 110 : afBars(nBar, 2) = 108 : afBars(nBar, 3) = 109
            End Select
        Next
        Dim oDP As CDP = DailyDP(afBars)
        Dim afHighGap() As Single = Nothing, afR2V() As Single = Nothing

        Assert.True(GetRTFilters(31, oDP, New CIndicatorLib(), afHighGap, afR2V))

        Assert.Equal(0.0F, afHighGap(19))
        Assert.Equal(1.0F, afHighGap(20))
        Assert.Equal(5.0F, afR2V(31))
    End Sub

End Class
