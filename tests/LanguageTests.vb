Imports Xunit
Imports ObroVia
Imports OTLanguage2009
Imports OTVotingEngine2009

''' <summary>The script functions of OTLanguage2009 as a script calls them, on a series the test builds.</summary>
Public Class LanguageTests

    ''' <summary>The real library with the NYSE's advancing and declining issues as its breadth data.</summary>
    Private Class CBreadthLib
        Inherits OTIndi2009.CIndicatorLib
        Protected Overrides Function BreadthData(ByVal nExchange As enuMarketBreadthExchange, ByVal sSeries As String, ByVal oDP As CNSDPBase, ByRef lOffset As Integer, ByRef lNumRec As Integer) As Single()
            If nExchange <> enuMarketBreadthExchange.conNYSE Then Return Nothing
            lOffset = 0 : lNumRec = oDP.NumRec
            Return If(sSeries = "ADV", New Single() {1500, 1200, 1800, 1000}, New Single() {1000, 1400, 1100, 1600})
        End Function
    End Class

    ''' <summary>A price series of the given bars (open = close), as the script host hands it over in SymbolData.</summary>
    Private Shared Function Series(ByVal nPeriodicity As enuPeriodicity, ByVal adDate() As Date, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single) As CDP
        Dim oDP As New CDP
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, nPeriodicity, 1, BradaTia.goTradePeriodMgr.GetReference("ABC", "US", "NYSE", nPeriodicity, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing), Nothing, Nothing, Nothing)
        oDP.InitialSize = adDate.Length
        For n As Integer = 0 To adDate.Length - 1
            oDP.AddBar(adDate(n), n, afClose(n), afHigh(n), afLow(n), afClose(n), 1000, 0, False)
        Next
        Return oDP
    End Function

    ''' <summary>Four daily bars (high, low, close): 10/8/9, 12/9/11, 13/10/12, 12/10/11.</summary>
    Private Shared Function DailyBars() As CDP
        Return Series(enuPeriodicity.Daily, {#1/5/2009#, #1/6/2009#, #1/7/2009#, #1/8/2009#}, {10, 12, 13, 12}, {8, 9, 10, 10}, {9, 11, 12, 11})
    End Function

    Private Shared Sub Start(ByVal oSeries As CNSDPBase, Optional ByVal oLib As CIndicatorLibBase = Nothing)
        _modIndicators._Initialize(If(oLib, New OTIndi2009.CIndicatorLib()))
        _modMain.SymbolData = oSeries
        _modMain._SetVBAFailure(False)
    End Sub

    Private Shared Sub AssertSeries(ByVal afExpected() As Single, ByVal afActual() As Single)
        Assert.Equal(afExpected.Length, afActual.Length)
        For i As Integer = 0 To afExpected.Length - 1
            Assert.Equal(afExpected(i), afActual(i), 3)
        Next
    End Sub

    ''' <summary>SMA(2) of the closes 9, 11, 12, 11: -, 10, 11.5, 11.5; the array form agrees. Maximum(2) and
    ''' Minimum(2) read the highs and the lows; Chande(2) of the closes covers the last bar.</summary>
    <Fact>
    Public Sub IndicatorOnSymbolEqualsItsArrayForm()
        Dim oSeries As CDP = DailyBars()
        Start(oSeries)
        AssertSeries({0, 10, 11.5, 11.5}, _modIndicators.MovingAverageSimple(2))
        AssertSeries(_modIndicators.MovingAverageSimple(2), _modIndicators.MovingAverageSimple(oSeries.ArrClose(), 2))
        AssertSeries({0, 12, 13, 13}, _modIndicators.Maximum(2))
        AssertSeries({0, 8, 9, 10}, _modIndicators.Minimum(2))
        AssertSeries({0, 0, 100, 0}, _modIndicators.ChandeMomentumOscillator(2))
        Assert.False(_modMain._GetVBAFailure())
    End Sub

    ''' <summary>A rolling sum of an array, and the NYSE advance/decline line: 500, 300, 1000, 400.</summary>
    <Fact>
    Public Sub MathAndMarketBreadthFunctions()
        Start(DailyBars(), New CBreadthLib())
        AssertSeries({0, 5, 7, 9}, _modIndicators.Summation(New Single() {2, 3, 4, 5}, 2))
        AssertSeries({500, 300, 1000, 400}, _modIndicators.MB_AdvanceDeclineLine(CIndicatorLibBase.enuMarketBreadthExchange.conNYSE))
        Assert.False(_modMain._GetVBAFailure())
    End Sub

    ''' <summary>Five-minute bars from 9:30: AfterTime(9, 40) flags 9:40 on (-1), BeforeTime the rest.</summary>
    <Fact>
    Public Sub SessionFilterOnIntradayBars()
        Dim adDate() As Date = {#1/5/2009 9:30:00 AM#, #1/5/2009 9:35:00 AM#, #1/5/2009 9:40:00 AM#, #1/5/2009 9:45:00 AM#}
        Start(Series(enuPeriodicity.Intraday, adDate, {1, 1, 1, 1}, {1, 1, 1, 1}, {1, 1, 1, 1}))
        AssertSeries({0, 0, -1, -1}, _modIndicators.AfterTime(9, 40))
        AssertSeries({-1, -1, 0, 0}, _modIndicators.BeforeTime(9, 40))
    End Sub

    ''' <summary>
    ''' From the previous day: 10/8/9 gives pivot 9, R1 10, S1 8; 12/9/11 gives pivot 10.6667, R1 12.3333;
    ''' 13/10/12 gives pivot 11.6667, R1 13.3333.
    ''' </summary>
    <Fact>
    Public Sub FloorPivotFromThePreviousDay()
        Start(DailyBars())
        AssertSeries({0, 9, 10.6667, 11.6667}, _modIndicators.FloorPivot(0))
        AssertSeries({0, 9, 10.6667, 11.6667}, _modIndicators.FloorPivot(6))
        AssertSeries({0, 10, 12.3333, 13.3333}, _modIndicators.FloorPivot(1))
        AssertSeries({0, 8, 9.3333, 10.3333}, _modIndicators.FloorPivot(2))
    End Sub

    ''' <summary>Intraday: the second day's bars all get the first day's levels (high 12, low 8, last close 11).</summary>
    <Fact>
    Public Sub DailyFloorPivotOnIntradayBars()
        Dim adDate() As Date = {#1/5/2009 10:00:00 AM#, #1/5/2009 3:00:00 PM#, #1/6/2009 10:00:00 AM#, #1/6/2009 3:00:00 PM#}
        Start(Series(enuPeriodicity.Intraday, adDate, {10, 12, 14, 13}, {8, 9, 12, 11}, {9, 11, 13, 12}))
        AssertSeries({0, 0, 31 / 3.0F, 31 / 3.0F}, _modIndicators.FloorPivotDaily(0))
    End Sub

    ''' <summary>A period of 0, and a plug-in whose add-on isn't installed: flagged, one zero per bar.</summary>
    <Fact>
    Public Sub BadInputAndMissingPlugInFail()
        Start(DailyBars())
        AssertSeries({0, 0, 0, 0}, _modIndicators.MovingAverageSimple(0))
        Assert.True(_modMain._GetVBAFailure())

        _modMain._SetVBAFailure(False)
        AssertSeries({0, 0, 0, 0}, _modIndicators.TrendBreak(20))
        Assert.True(_modMain._GetVBAFailure())
    End Sub

End Class
