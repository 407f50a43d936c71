Imports Xunit
Imports ObroVia
Imports OTVotingEngine2009
Imports OTIndi2009
Imports OTRTStocksStrategy2009

Public Class PriceSeriesTests

    Private Shared ReadOnly mdDay0 As New Date(2009, 3, 2)

    Private Shared Function NewDP(ByVal nPeriodicity As enuPeriodicity, Optional ByVal nCompression As Short = 1, Optional ByVal sSymbol As String = "ABC") As CDP
        Dim oDP As New CDP
        oDP.Initialize(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, nPeriodicity, nCompression, BradaTia.goTradePeriodMgr.GetReference(sSymbol, "US", "NYSE", nPeriodicity, nCompression, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing), Nothing, Nothing, Nothing)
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

    ''' <summary>
    ''' Two incoming bars of one day merge into one, which keeps the later bar's open interest.
    ''' </summary>
    <Fact>
    Public Sub BarsOfOneDayMergeWithTheirOpenInterest()
        Dim oDP As CDP = NewDP(enuPeriodicity.Daily)
        oDP.AddBarsToDP(4, {10, 10, 11, 12}, {11, 11, 12, 13}, {9, 9, 10, 11}, {10, 10, 11, 12}, {100, 100, 100, 100}, {mdDay0, mdDay0, mdDay0.AddDays(1), mdDay0.AddDays(2)}, {1, 2, 3, 4})

        Assert.Equal(3, oDP.NumRec)
        Assert.Equal(New Single() {2, 3, 4}, New Single() {oDP.OpenInt(0), oDP.OpenInt(1), oDP.OpenInt(2)})
    End Sub

    <Fact>
    Public Sub TicksBecomeBarsOfTheCompression()
        Dim oDP As CDP = NewDP(enuPeriodicity.Intraday, 5)
        Dim dStart As Date = mdDay0.AddHours(10)
        ' The last tick, at 16:02, is after the session's close and is dropped.
        Dim adTimes() As Date = {dStart.AddMinutes(1), dStart.AddMinutes(3), dStart.AddMinutes(4), dStart.AddMinutes(6), dStart.AddMinutes(9), dStart.AddMinutes(362)}
        Dim afPrices() As Single = {100, 102, 99, 101, 103, 104}
        Dim afVolume() As Single = {10, 20, 30, 40, 50, 60}

        Assert.Equal(2, oDP.ProcessTicks(adTimes, afPrices, afVolume, 6))

        ' Bars are dated by their opening time: 5-minute bars from the 9:30 open start at 10:00
        ' and 10:05.
        Assert.Equal(2, oDP.NumRec)
        Assert.Equal(dStart, oDP.Date(0))
        Assert.Equal(dStart.AddMinutes(5), oDP.Date(1))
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

        ' The spread's weeks are dated by the open of their Monday, 9:30.
        Assert.Equal(5, oSpread.NumRec)
        Assert.Equal(mdDay0.AddDays(7).AddMinutes(570), oSpread.Date(0))
        Assert.Equal(mdDay0.AddDays(35).AddMinutes(570), oSpread.Date(4))
        ' Week 1: A closes 112, B closes 100.
        Assert.Equal(12.0F, oSpread.Close(0))
        Assert.Equal(600.0F, oSpread.Volume(0))
        Assert.Equal("AAA-BBB", oSpread.Symbol)
        ' B / A (operator 6) over a week in which A traded nothing has no volume.
        oDP1.AddBar(mdDay0.AddDays(35), 5, 115, 117, 113, 116, 0, 0, True)
        Assert.Equal(0.0F, CDP.CreateSpreadDP(oDP1, oDP2, "BBB/AAA", enuSymbolType.Spread, enuPeriodicity.Weekly, 6, 1, 1, Nothing).Volume(4))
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
