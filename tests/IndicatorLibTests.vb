Imports Xunit

''' <summary>The indicator library as scripts and strategies get it (OTIndi2009.CIndicatorLib), against values worked by hand.</summary>
Public Class IndicatorLibTests

    ''' <summary>
    ''' The library is typed as the base class, so the tests go through the members that
    ''' CIndicatorLibBase declares.
    ''' </summary>
    Private ReadOnly moLib As ObroVia.CIndicatorLibBase = New OTIndi2009.CIndicatorLib()

    Private Shared Sub AssertSeries(ByVal afExpected() As Single, ByVal afActual() As Single)
        Assert.Equal(afExpected.Length, afActual.Length)
        For i As Integer = 0 To afExpected.Length - 1
            ' Values are compared to three decimal places, which allows for Single rounding.
            Assert.Equal(afExpected(i), afActual(i), 3)
        Next
    End Sub

    <Fact>
    Public Sub SimpleMovingAverageOfThreeBars()
        Dim afOut() As Single = Nothing
        ' Start 0, count 6 and period 3: the first two outputs stay 0 because fewer than three
        ' bars exist, then each output is the mean of the last three, e.g. (1+2+3)/3 = 2.
        Assert.True(moLib.indSimpleMovAvg(0, 6, {1, 2, 3, 4, 5, 6}, 3, afOut))
        AssertSeries({0, 0, 2, 3, 4, 5}, afOut)
    End Sub

    <Fact>
    Public Sub HighestHighOfThreeBars()
        Dim afOut() As Single = Nothing
        ' Each output is the largest of the current and the two previous values: at index 5 the
        ' window 1, 5, 9 gives 9, which stays through index 7 (9, 2, 6).
        Assert.True(moLib.indHighestHigh(0, 8, {3, 1, 4, 1, 5, 9, 2, 6}, 3, afOut))
        AssertSeries({0, 0, 4, 4, 5, 9, 9, 9}, afOut)
    End Sub

    ''' <summary>Changes +1 -1 +2 +1; Wilder averages over 2: gain 0.5 / loss 0.5, then 1.25 / 0.25, then 1.125 / 0.125.</summary>
    <Fact>
    Public Sub RSIUsesWilderSmoothing()
        Dim afOut() As Single = Nothing
        ' RSI = 100 - 100/(1 + gain/loss): 0.5/0.5 = 1 gives 50, 1.25/0.25 = 5 gives 100 - 100/6,
        ' and 1.125/0.125 = 9 gives 90.
        Assert.True(moLib.indRelStrengthIndex(0, 5, {10, 11, 10, 12, 13}, 2, afOut))
        AssertSeries({0, 0, 50, 100 - 100 / 6, 90}, afOut)
    End Sub

    ''' <summary>Mean 5, population standard deviation 2: bands at 9 and 1.</summary>
    <Fact>
    Public Sub BollingerBandsTwoDeviations()
        Dim afUpper() As Single = Nothing, afStdDev() As Single = Nothing, afMiddle() As Single = Nothing, afLower() As Single = Nothing
        ' Period 8 covers all eight values, and with 2 deviations the bands lie at 5 ± 2×2.
        Assert.True(moLib.indBollingerBands(0, 8, {2, 4, 4, 4, 5, 5, 7, 9}, 8, 2, afUpper, afStdDev, afMiddle, afLower))
        Assert.Equal(9.0F, afUpper(7), 4)
        Assert.Equal(5.0F, afMiddle(7), 4)
        Assert.Equal(1.0F, afLower(7), 4)
    End Sub

    <Fact>
    Public Sub CountPastTheDataOrBadPeriodsFail()
        Dim afOut() As Single = Nothing
        ' A count of 7 reaches past the six values, and a period of 0 is refused; both calls
        ' return False.
        Assert.False(moLib.indSimpleMovAvg(0, 7, {1, 2, 3, 4, 5, 6}, 3, afOut))
        Assert.False(moLib.indSimpleMovAvg(0, 6, {1, 2, 3, 4, 5, 6}, 0, afOut))
        Assert.False(moLib.indLog(0, 6, {1, 2, 3, 4, 5, 6}, afOut))
        ' None of the failing calls assigns the output array, so it is still Nothing.
        Assert.Null(afOut)
    End Sub

    ''' <summary>The scripts clean every result: the logarithm of -1 (not a number) becomes 0.</summary>
    <Fact>
    Public Sub CleanDataZeroesWhatIsNotANumber()
        Dim afOut() As Single = Nothing
        Assert.True(moLib.indLog(0, 1, {-1, CSng(Math.E)}, afOut))
        ' CleanData works in place: the not-a-number from log(-1) becomes 0, while log(e) = 1 is
        ' kept.
        OTIndi2009.CIndicatorLib.CleanData(afOut)
        AssertSeries({0, 1}, afOut)
    End Sub

End Class
