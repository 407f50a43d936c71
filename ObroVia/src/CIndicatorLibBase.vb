Option Strict Off
Option Explicit On

Imports System.Math

''' <summary>
''' Base of the indicator library. Every ind* function takes a start bar and a bar count (where its
''' callers pass Length - 1, the last bar instead: nEnd), the input series and periods, and fills its
''' ByRef outputs with new arrays as long as the first input: bars from the start to the end are
''' computed, bars before the first full window and outside the range stay 0. A range past the data,
''' a missing series or a period below 1 returns False and leaves the outputs as they were.
''' </summary>
Public MustInherit Class CIndicatorLibBase

  ''' <summary>
  ''' indMarketBreadth only hands the exchange on to BreadthData, together with a series name. What
  ''' each value selects is left to the overriding BreadthData, so renumbering these members changes
  ''' what an override receives.
  ''' </summary>
  Public Enum enuMarketBreadthExchange
    conNYSE = 0
    conNASDAQ = 1
    conAMEX = 2
    conCBOE = 3
  End Enum

  ''' <summary>
  ''' indMarketBreadth uses the value + 1 as an index into its Choose list of series names, so the
  ''' order and the values 0 to 13 must stay in step with that list. A member added here needs a
  ''' matching entry there, in the same position.
  ''' </summary>
  Public Enum enuMarketBreadthIndicator
    conmkAdvanceDecline = 0
    conmkAbove50 = 1
    conmkAbove150 = 2
    conmkAbove200 = 3
    conmkHighLowRatio2Week = 4
    conmkHighLowRatio4Week = 5
    conmkTraderIndex = 6
    conmkBullishPercentIndex = 7
    conmkMcClellanOscillator = 8
    conmkMcClellanSummationIndex = 9
    conmkPutCallRatioEquities = 10
    conmkPutCallRatioIndexes = 11
    conmkPutCallRatioTotal = 12
    conmkVIX = 13
  End Enum

#Region "Moving averages, highs and lows"

  ''' <summary>
  ''' Each output is the mean of the nPeriods bars ending at that bar, so the first value is at
  ''' nStart + nPeriods - 1. With nStart 0 and nPeriods 3, bars 0 and 1 stay 0 and bar 2 is the mean
  ''' of bars 0 to 2.
  ''' </summary>
  Public Function indSimpleMovAvg(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    ' InvalidArguments turns nCount into nEnd, the last bar, which every helper below takes as its
    ' end. On failure nothing is assigned, so afOutput keeps whatever the caller passed in.
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    afOutput = Sma(afInput, nStart, nEnd, nPeriods) : Return True
  End Function

  ''' <summary>Seeded with the first bar's value: EMA = EMA + 2 / (nPeriods + 1) * (value - EMA).</summary>
  Public Function indExpMovAvg(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' Ema seeds with the value at nStart, so the output at nStart equals the input there and every
    ' bar from nStart on is filled, unlike the simple average. With nPeriods 3 the factor is 0.5,
    ' so inputs 10 then 12 give 10 then 11.
    afOutput = Ema(afInput, nStart, nEnd, nPeriods) : Return True
  End Function

  Public Function indWeightedMovAvg(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' The weights run from 1 for the oldest bar of the window up to n for the bar itself, and the
    ' divisor n(n + 1) / 2 is their sum. For three bars 1, 2, 3 the value is (1 + 4 + 9) / 6 =
    ' 2.33.
    afOutput = OverWindows(afInput, nStart, nEnd, nPeriods, Function(x, i0, i1) Enumerable.Range(i0, i1 - i0 + 1).Sum(Function(i) CDbl(x(i)) * (i - i0 + 1)) / ((i1 - i0 + 1) * (i1 - i0 + 2) / 2))
    Return True
  End Function

  ''' <summary>A simple average of a simple average, each over (nPeriods + 2) \ 2 bars.</summary>
  Public Function indTriangularMovingAverage(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    ' n is worked out before the check but only used after it has passed. nPeriods 10 gives n = 6,
    ' and nPeriods 9 gives 5.
    Dim nEnd As Integer, n As Integer = (nPeriods + 2) \ 2
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' The inner average is first valid at nStart + n - 1, so the outer one is started there, and
    ' its first value lands at nStart + 2n - 2. With nPeriods 10 that is nStart + 10.
    afOutput = Sma(Sma(afInput, nStart, nEnd, n), nStart + n - 1, nEnd, n) : Return True
  End Function

  ''' <summary>EMA of value + (value - value (nPeriods - 1) \ 2 bars ago).</summary>
  Public Function indZeroLagExponentialMovingAverage(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    ' nLag is half the span back. With nPeriods 10 it is 4, so each adjusted input is 2 * value
    ' less the value four bars earlier.
    Dim nEnd As Integer, nLag As Integer = (nPeriods - 1) \ 2
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' The adjusted series and its EMA both start at nStart + nLag, so the lagged read never
    ' reaches before nStart. The EMA is seeded on that first adjusted bar.
    afOutput = Ema(ForBars(afInput.Length, nStart + nLag, nEnd, Function(i) 2 * afInput(i) - afInput(i - nLag)), nStart + nLag, nEnd, nPeriods) : Return True
  End Function

  ''' <summary>Kaufman's adaptive average: efficiency ratio over nEffPeriods scales the smoothing between the fast and slow constants.</summary>
  Public Function indMovingAverageAdaptive(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nFastPeriods As Integer, ByVal nSlowPeriods As Integer, ByVal nEffPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nFastPeriods, nSlowPeriods, nEffPeriods}, afInput) Then Return False
    ' The fast and slow constants are the EMA factors of their periods: 2 bars give 2 / 3 and 30
    ' bars give 2 / 31. d carries the adaptive average from one bar to the next.
    Dim fFast As Double = 2 / (nFastPeriods + 1), fSlow As Double = 2 / (nSlowPeriods + 1), d As Double = 0
    afOutput = New Single(afInput.Length - 1) {}
    ' Each bar needs nEffPeriods one-bar changes behind it, and each change reads the bar before,
    ' so the loop starts at nStart + nEffPeriods. A range shorter than that leaves the output all
    ' 0.
    For i As Integer = nStart + nEffPeriods To nEnd
      Dim fVol As Double = 0
      ' fVol is the path length of the window: the sum of the absolute one-bar changes.
      For j As Integer = i - nEffPeriods + 1 To i : fVol += Abs(afInput(j) - afInput(j - 1)) : Next
      ' The efficiency ratio (net change over path length, 0 for a flat window) lies between 0 and
      ' 1 and places the constant between slow and fast before it is squared. With a ratio of 1
      ' and the constants above, the result is (2/3)^2 = 0.44.
      Dim fSC As Double = (SafeDivide(Abs(afInput(i) - afInput(i - nEffPeriods)), fVol) * (fFast - fSlow) + fSlow) ^ 2
      ' On the first bar the average is seeded with the previous input. It then moves toward the
      ' bar's value by the squared constant, so a choppy window barely moves it.
      d = If(i = nStart + nEffPeriods, afInput(i - 1), d) : d += fSC * (afInput(i) - d) : afOutput(i) = d
    Next
    Return True
  End Function

  Public Function indHighestHigh(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' HighestOf takes the largest value of the window ending at each bar. Bars before nStart +
    ' nPeriods - 1 stay 0.
    afOutput = OverWindows(afInput, nStart, nEnd, nPeriods, AddressOf HighestOf) : Return True
  End Function

  Public Function indLowestLow(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' This is the mirror of indHighestHigh, taking the smallest value of each window.
    afOutput = OverWindows(afInput, nStart, nEnd, nPeriods, AddressOf LowestOf) : Return True
  End Function

  ''' <summary>The highest value of the last nDaysBack bars, or Nothing on failure.</summary>
  Public Function indMovingMaximum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nDaysBack As Integer, ByVal afInput() As Single) As Single()
    Dim afOut() As Single = Nothing
    ' indHighestHigh's result is not checked: on bad arguments afOut stays Nothing, and Nothing is
    ' what the caller gets. The window length comes before the series in this signature, unlike in
    ' indHighestHigh.
    indHighestHigh(nStart, nCount, afInput, nDaysBack, afOut) : Return afOut
  End Function

  Public Function indMovingMinimum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nDaysBack As Integer, ByVal afInput() As Single) As Single()
    Dim afOut() As Single = Nothing
    indLowestLow(nStart, nCount, afInput, nDaysBack, afOut) : Return afOut
  End Function

  ''' <summary>Upper band the highest high, lower band the lowest low of nPeriods bars, both moved nOffset bars forward.</summary>
  Public Function indDonchianChannels(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow) Then Return False
    ' The window results are first valid at nStart + nPeriods - 1, so Shift moves only bars from
    ' there to nEnd. With nOffset 2, bar 20's band shows at bar 22, and bars pushed past nEnd are
    ' dropped.
    afUpper = Shift(OverWindows(afHigh, nStart, nEnd, nPeriods, AddressOf HighestOf), nStart + nPeriods - 1, nEnd, nOffset)
    afLower = Shift(OverWindows(afLow, nStart, nEnd, nPeriods, AddressOf LowestOf), nStart + nPeriods - 1, nEnd, nOffset)
    Return True
  End Function

  ''' <summary>Average of the highs plus fPctAbove percent and of the lows minus fPctBelow percent, moved nOffset bars forward.</summary>
  Public Function indMovingAverageEnvelope(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow) Then Return False
    ' n0 is the first bar at which both averages have a full window.
    Dim afH() As Single = Sma(afHigh, nStart, nEnd, nPeriods), afL() As Single = Sma(afLow, nStart, nEnd, nPeriods), n0 As Integer = nStart + nPeriods - 1
    ' The percentages are in percent, not fractions: fPctAbove 2 raises an averaged high of 50 to
    ' 51. The lower band likewise takes fPctBelow percent off the averaged low.
    afUpper = Shift(ForBars(afHigh.Length, n0, nEnd, Function(i) afH(i) * (1 + fPctAbove / 100)), n0, nEnd, nOffset)
    afLower = Shift(ForBars(afHigh.Length, n0, nEnd, Function(i) afL(i) * (1 - fPctBelow / 100)), n0, nEnd, nOffset)
    Return True
  End Function

  ''' <summary>Trading bands: the envelope fPercent percent above and below, without offset.</summary>
  Public Function indPriceEnvelopes(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal fPercent As Single, ByRef afEnvelopeHigh() As Single, ByRef afEnvelopeLow() As Single) As Boolean
    ' This passes an offset of 0 and the same percent both ways to the envelope.
    Return indMovingAverageEnvelope(nStart, nCount, afHigh, afLow, nPeriods, 0, fPercent, fPercent, afEnvelopeHigh, afEnvelopeLow)
  End Function

  ''' <summary>The middle of the highest and lowest value of nPeriods bars.</summary>
  Public Function indMidPoint(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    ' The functions that take nEnd turn it into a count for InvalidArguments, which hands the same
    ' bar back as nLast.
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods}, afInput) Then Return False
    ' The window 8, 12, 10 gives (12 + 8) / 2 = 10.
    afOutput = OverWindows(afInput, nStart, nLast, nPeriods, Function(x, i0, i1) (HighestOf(x, i0, i1) + LowestOf(x, i0, i1)) / 2) : Return True
  End Function

  ''' <summary>The average of all bars from the start up to each bar.</summary>
  Public Function indRunningAveragePrice(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afInput) Then Return False
    ' Each bar re-sums everything from nStart, so the work grows with the square of the range. The
    ' value at bar nStart is that bar's own value.
    afOutput = ForBars(afInput.Length, nStart, nEnd, Function(i) Mean(afInput, nStart, i)) : Return True
  End Function

#End Region

#Region "Oscillators on one series"

  ''' <summary>Wilder's RSI: 100 - 100 / (1 + average gain / average loss), both Wilder-smoothed over nPeriods changes.</summary>
  Public Function indRelStrengthIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' Gains start at nStart + 1 because each needs the bar before. Wilder smoothing from there is
    ' first valid at nStart + nPeriods.
    Dim afUp() As Single = WilderSmooth(ForBars(afInput.Length, nStart + 1, nEnd, Function(i) Max(afInput(i) - afInput(i - 1), 0)), nStart + 1, nEnd, nPeriods)
    ' Losses are kept as positive amounts, in the same array layout as the gains, so the two line
    ' up bar for bar.
    Dim afDn() As Single = WilderSmooth(ForBars(afInput.Length, nStart + 1, nEnd, Function(i) Max(afInput(i - 1) - afInput(i), 0)), nStart + 1, nEnd, nPeriods)
    ' A window with no losses gives 100 instead of a division by zero. An average gain of 2
    ' against an average loss of 1 gives 100 - 100 / 3 = 66.67.
    afOutput = ForBars(afInput.Length, nStart + nPeriods, nEnd, Function(i) If(afDn(i) = 0, 100, 100 - 100 / (1 + afUp(i) / afDn(i)))) : Return True
  End Function

  Public Function indMACD(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afInput) Then Return False
    ' Both EMAs are seeded at nStart, so the line is 0 there and fills every bar after it. The
    ' result is positive while the nPeriods1 average is above the nPeriods2 one.
    afOutput = Diff(Ema(afInput, nStart, nEnd, nPeriods1), Ema(afInput, nStart, nEnd, nPeriods2), nStart, nEnd) : Return True
  End Function

  ''' <summary>MACD less its nPeriods3 EMA.</summary>
  Public Function indMACDHistogram(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer, ByRef afOutput() As Single) As Boolean
    Dim afMACD() As Single = Nothing
    ' indMACD checks only its own two periods, so nPeriods3 is checked here first.
    If nPeriods3 < 1 OrElse Not indMACD(nStart, nCount, afInput, nPeriods1, nPeriods2, afMACD) Then Return False
    ' nStart + nCount - 1 is the same last bar indMACD worked to. That makes the signal EMA and
    ' the difference cover exactly the MACD's range.
    afOutput = Diff(afMACD, Ema(afMACD, nStart, nStart + nCount - 1, nPeriods3), nStart, nStart + nCount - 1) : Return True
  End Function

  ''' <summary>Difference of the nPeriods1 and nPeriods2 simple averages.</summary>
  Public Function indPriceOscillator(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afInput) Then Return False
    ' The difference starts where the longer average has its first value, so a bar is never
    ' compared with an unfilled 0. With 10 and 30 periods that is nStart + 29.
    afOutput = Diff(Sma(afInput, nStart, nEnd, nPeriods1), Sma(afInput, nStart, nEnd, nPeriods2), nStart + Max(nPeriods1, nPeriods2) - 1, nEnd) : Return True
  End Function

  ''' <summary>Difference of the nPeriods1 and nPeriods2 simple averages of volume.</summary>
  Public Function indVolOsc(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afVolume() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    ' Volume takes the place of the price, with the same start rules.
    Return indPriceOscillator(nStart, nCount, afVolume, nPeriods1, nPeriods2, afOutput)
  End Function

  ''' <summary>100 * (EMA(nPeriods1) - EMA(nPeriods2)) / EMA(nPeriods2) of volume.</summary>
  Public Function indPercentageVolumeOscillator(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afVolume() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afVolume) Then Return False
    Dim afF() As Single = Ema(afVolume, nStart, nEnd, nPeriods1), afS() As Single = Ema(afVolume, nStart, nEnd, nPeriods2)
    ' A slow average of 0 gives 0 rather than an error. A fast average of 110 against a slow one
    ' of 100 gives 10.
    afOutput = ForBars(afVolume.Length, nStart, nEnd, Function(i) 100 * SafeDivide(afF(i) - afS(i), afS(i))) : Return True
  End Function

  ''' <summary>Value less the value nPeriods bars before.</summary>
  Public Function indMomentum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' Bars before nStart + nPeriods stay 0, because their reference bar would fall before the
    ' range.
    afOutput = ForBars(afInput.Length, nStart + nPeriods, nEnd, Function(i) afInput(i) - afInput(i - nPeriods)) : Return True
  End Function

  ''' <summary>Percent change over nPeriods bars.</summary>
  Public Function indPriceRateOfChange(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' A reference of 100 and a value of 110 give 10. A reference of 0 gives 0.
    afOutput = ForBars(afInput.Length, nStart + nPeriods, nEnd, Function(i) 100 * SafeDivide(afInput(i) - afInput(i - nPeriods), afInput(i - nPeriods))) : Return True
  End Function

  ''' <summary>Chande: 100 * (sum of gains - sum of losses) / (sum of gains + sum of losses) over nPeriods changes.</summary>
  Public Function indChandeMomentumOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods}, afInput) Then Return False
    ' The one-bar changes start at nStart + 1, so the first window of nPeriods changes ends at
    ' nStart + nPeriods.
    Dim afChg() As Single = ForBars(afInput.Length, nStart + 1, nLast, Function(i) afInput(i) - afInput(i - 1))
    ' The plain sum of the changes is gains less losses, and the sum of their absolute values is
    ' gains plus losses. Changes +2, -1, +3 give 100 * 4 / 6 = 66.67, and a flat window gives 0.
    afOutput = OverWindows(afChg, nStart + 1, nLast, nPeriods, Function(x, i0, i1) 100 * SafeDivide(SumOf(x, i0, i1), Enumerable.Range(i0, i1 - i0 + 1).Sum(Function(i) Abs(x(i))))) : Return True
  End Function

  ''' <summary>Value (nPeriods \ 2 + 1) bars before less the nPeriods simple average.</summary>
  Public Function indDetrendedPriceOscillator(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    ' nPeriods 20 gives nBack = 11, and nPeriods 1 gives 1.
    Dim nEnd As Integer, nBack As Integer = nPeriods \ 2 + 1
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    Dim afMA() As Single = Sma(afInput, nStart, nEnd, nPeriods)
    ' Output starts at the later of two bars: where the average begins, and where the lagged read
    ' stays inside the range. That is nStart + 19 for 20 periods, and nStart + 1 for 1 period.
    afOutput = ForBars(afInput.Length, nStart + Max(nPeriods - 1, nBack), nEnd, Function(i) afInput(i - nBack) - afMA(i)) : Return True
  End Function

  ''' <summary>Aroon over nPeriods + 1 bars: up and down are 100 * (nPeriods - bars since the highest / lowest) / nPeriods, the oscillator up less down.</summary>
  Public Function indAroonOscillator(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afUp() As Single, ByRef afDown() As Single, ByRef afOscillator() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' The window holds nPeriods + 1 bars and is first complete at nStart + nPeriods. Last picks
    ' the newest bar that equals the extreme, so ties count from the most recent one. With
    ' nPeriods 14, a high 3 bars back gives 100 * 11 / 14 = 78.57, and a high on the bar itself
    ' gives 100.
    afUp = OverWindows(afInput, nStart, nEnd, nPeriods + 1, Function(x, i0, i1) 100 * (nPeriods - i1 + Enumerable.Range(i0, i1 - i0 + 1).Last(Function(i) x(i) = HighestOf(x, i0, i1))) / nPeriods)
    ' The down line mirrors the up line on the lowest value, with the same tie rule.
    afDown = OverWindows(afInput, nStart, nEnd, nPeriods + 1, Function(x, i0, i1) 100 * (nPeriods - i1 + Enumerable.Range(i0, i1 - i0 + 1).Last(Function(i) x(i) = LowestOf(x, i0, i1))) / nPeriods)
    ' Only bars where both lines exist are differenced.
    afOscillator = Diff(afUp, afDown, nStart + nPeriods, nEnd) : Return True
  End Function

  ''' <summary>TRIX: percent change of the triple-smoothed EMA.</summary>
  Public Function indTrix(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' All three EMAs are seeded at nStart, so the triple-smoothed line fills the whole range and
    ' the change can start at nStart + 1.
    Dim afT() As Single = Ema(Ema(Ema(afInput, nStart, nEnd, nPeriods), nStart, nEnd, nPeriods), nStart, nEnd, nPeriods)
    ' This is the percent change from the bar before. A previous smoothed value of 0 gives 0.
    afOutput = ForBars(afInput.Length, nStart + 1, nEnd, Function(i) 100 * SafeDivide(afT(i) - afT(i - 1), afT(i - 1))) : Return True
  End Function

  ''' <summary>Change of the triple-smoothed EMA from the bar before, in price units.</summary>
  Public Function indTrixMomentum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' The same triple-smoothed line as indTrix, differenced without dividing, so the result stays
    ' in price units.
    Dim afT() As Single = Ema(Ema(Ema(afInput, nStart, nEnd, nPeriods), nStart, nEnd, nPeriods), nStart, nEnd, nPeriods)
    afOutput = ForBars(afInput.Length, nStart + 1, nEnd, Function(i) afT(i) - afT(i - 1)) : Return True
  End Function

  ''' <summary>Trend intensity: of the deviations from the nPeriods1 average over the last nPeriods2 bars, the share above it, in percent.</summary>
  Public Function indTrendIntensityIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afInput) Then Return False
    ' The deviations exist from the first bar of the nPeriods1 average.
    Dim afDev() As Single = Diff(afInput, Sma(afInput, nStart, nEnd, nPeriods1), nStart + nPeriods1 - 1, nEnd)
    ' The earliest nPeriods2 window of deviations ends at nStart + nPeriods1 + nPeriods2 - 2.
    ' Deviations +3, -1, +2 give 100 * 5 / 6 = 83.33, and a window with no deviation gives 0.
    afOutput = OverWindows(afDev, nStart + nPeriods1 - 1, nEnd, nPeriods2, Function(x, i0, i1) 100 * SafeDivide(Enumerable.Range(i0, i1 - i0 + 1).Sum(Function(i) Max(x(i), 0)), Enumerable.Range(i0, i1 - i0 + 1).Sum(Function(i) Abs(x(i)))))
    Return True
  End Function

  ''' <summary>Vertical horizontal filter: (highest - lowest) / sum of absolute changes over nPeriods.</summary>
  Public Function indVerticalHorizontalFilter(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' The absolute one-bar changes start at nStart + 1.
    Dim afChg() As Single = ForBars(afInput.Length, nStart + 1, nEnd, Function(i) Abs(afInput(i) - afInput(i - 1)))
    ' Output starts at nStart + nPeriods, so every change summed for a bar comes from inside the
    ' range. A window with no change gives 0.
    afOutput = ForBars(afInput.Length, nStart + nPeriods, nEnd, Function(i) SafeDivide(HighestOf(afInput, i - nPeriods + 1, i) - LowestOf(afInput, i - nPeriods + 1, i), SumOf(afChg, i - nPeriods + 1, i)))
    Return True
  End Function

  ''' <summary>Number of times the value crossed its nPeriods simple average within the last nLookBack bars.</summary>
  Public Function indMACrossOverCount(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods, nLookBack}, afInput) Then Return False
    Dim afMA() As Single = Sma(afInput, nStart, nEnd, nPeriods)
    ' A cross is a change of side between the bar before and the bar itself. It needs the average
    ' on both bars, so the flags start one bar after the average's first value. A value equal to
    ' its average counts as not above.
    Dim afX() As Single = ForBars(afInput.Length, nStart + nPeriods, nEnd, Function(i) If((afInput(i) > afMA(i)) <> (afInput(i - 1) > afMA(i - 1)), 1, 0))
    ' The counts are sums of flags over nLookBack bars, first at nStart + nPeriods + nLookBack -
    ' 1.
    afOutput = OverWindows(afX, nStart + nPeriods, nEnd, nLookBack, AddressOf SumOf) : Return True
  End Function

  ''' <summary>Dorsey's relative volatility index: RSI-like ratio of the nStdDevPeriods standard deviation on up and down bars, Wilder-smoothed over nPeriods.</summary>
  Public Function indRelativeVolatilityIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByVal nStdDevPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods, nStdDevPeriods}, afInput) Then Return False
    ' The same index feeds indInertia, which is why it lives in a shared helper.
    afOutput = RelVolatilityIndex(afInput, nStart, nEnd, nPeriods, nStdDevPeriods) : Return True
  End Function

#End Region

#Region "Statistics and regression"

  ''' <summary>Population standard deviation over nPeriods.</summary>
  Public Function indStdDev(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' SDev divides by the window length, not by length - 1: the values 1, 2, 3 give sqrt(2 / 3) =
    ' 0.816.
    afOutput = OverWindows(afInput, nStart, nEnd, nPeriods, AddressOf SDev) : Return True
  End Function

  ''' <summary>Upper and lower bands fDeviations standard deviations from the nPeriods simple average (middle).</summary>
  Public Function indBollingerBands(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single, ByRef afUpper() As Single, ByRef afStdDev() As Single, ByRef afMiddle() As Single, ByRef afLower() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' n0 is the first bar with a full window for both the average and the deviation.
    Dim afM() As Single = Sma(afInput, nStart, nEnd, nPeriods), afSD() As Single = OverWindows(afInput, nStart, nEnd, nPeriods, AddressOf SDev), n0 As Integer = nStart + nPeriods - 1
    ' The upper band is the average plus fDeviations deviations: an average of 50, a deviation of
    ' 2 and fDeviations 2 give 54, and the lower band 46.
    afUpper = ForBars(afInput.Length, n0, nEnd, Function(i) afM(i) + fDeviations * afSD(i))
    afLower = ForBars(afInput.Length, n0, nEnd, Function(i) afM(i) - fDeviations * afSD(i))
    ' The middle and deviation outputs are the helper arrays themselves, filled from n0.
    afMiddle = afM : afStdDev = afSD : Return True
  End Function

  Public Function indSummation(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods}, afInput) Then Return False
    ' Each value is the sum of the window ending at that bar, first at nStart + nPeriods - 1.
    afOutput = OverWindows(afInput, nStart, nLast, nPeriods, AddressOf SumOf) : Return True
  End Function

  ''' <summary>The most frequent value of nPeriods bars; of equally frequent values nType 0 takes the lowest, any other the highest.</summary>
  Public Function indMode(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal nType As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods}, afInput) Then Return False
    ' Values are grouped by exact equality, and the groups are sorted by count. Ties are broken by
    ' value ascending for nType 0, or by negated value, so highest first, otherwise. The window 1,
    ' 2, 2, 3, 3 gives 2 for nType 0 and 3 otherwise.
    afOutput = OverWindows(afInput, nStart, nLast, nPeriods, Function(x, i0, i1) x.Skip(i0).Take(i1 - i0 + 1).GroupBy(Function(f) f).OrderByDescending(Function(g) g.Count()).ThenBy(Function(g) If(nType = 0, g.Key, -g.Key)).First().Key)
    Return True
  End Function

  Public Function indCoVariance(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput1() As Single, ByVal afInput2() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput1, afInput2) Then Return False
    ' The windows run over afInput1, and the same bars are read from afInput2, which
    ' InvalidArguments has checked against the last bar too. The covariance divides by the window
    ' length.
    afOutput = OverWindows(afInput1, nStart, nEnd, nPeriods, Function(x, i0, i1) Covariance(x, afInput2, i0, i1)) : Return True
  End Function

  ''' <summary>Pearson correlation over nPeriods.</summary>
  Public Function indCorrelation(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput1() As Single, ByVal afInput2() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput1, afInput2) Then Return False
    ' The correlation is 0 when either series is flat across the window, since SafeDivide meets a
    ' zero denominator.
    afOutput = OverWindows(afInput1, nStart, nEnd, nPeriods, Function(x, i0, i1) Corr(x, afInput2, i0, i1)) : Return True
  End Function

  ''' <summary>Correlation of the bar-to-bar returns (prices brought to one scale) over nPeriods.</summary>
  Public Function indCorrelationNormalized(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput1() As Single, ByVal afInput2() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput1, afInput2) Then Return False
    ' Returns bring series at different price levels to one scale: 100 to 102 and 50 to 51 are
    ' both 0.02. They start at nStart + 1, so the first window ends at nStart + nPeriods.
    Dim afR2() As Single = BarReturns(afInput2, nStart, nEnd)
    afOutput = OverWindows(BarReturns(afInput1, nStart, nEnd), nStart + 1, nEnd, nPeriods, Function(x, i0, i1) Corr(x, afR2, i0, i1)) : Return True
  End Function

  ''' <summary>Beta against the reference series: covariance of the returns / variance of the reference's returns over nPeriods.</summary>
  Public Function indBeta(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nPeriods As Integer, ByVal afInput() As Single, ByVal afReference() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput, afReference) Then Return False
    Dim afRR() As Single = BarReturns(afReference, nStart, nEnd)
    ' Beta is the covariance of the two return series over the variance of the reference's, both
    ' dividing by the window length. If the input's return is twice the reference's on every bar,
    ' beta is 2. A flat reference gives 0.
    afOutput = OverWindows(BarReturns(afInput, nStart, nEnd), nStart + 1, nEnd, nPeriods, Function(x, i0, i1) SafeDivide(Covariance(x, afRR, i0, i1), Covariance(afRR, afRR, i0, i1))) : Return True
  End Function

  ''' <summary>Performance over nPeriods bars against the reference's: their ratio in price units, else its excess in percent.</summary>
  Public Function indRelativeStrength(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nPeriods As Integer, ByVal nUnit As enuUnitType, ByVal afInput() As Single, ByVal afReference() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput, afReference) Then Return False
    ' Price units give the plain ratio of the two growth factors. Any other unit gives (ratio - 1)
    ' * 100.
    Dim dScale As Double = If(nUnit = enuUnitType.enuUnitPrice, 1, 100), dLess As Double = If(nUnit = enuUnitType.enuUnitPrice, 0, 1)
    ' An input going from 100 to 110 (factor 1.1) against a reference going from 100 to 105 (1.05)
    ' gives 1.048 in price units, or 4.76 otherwise. A zero denominator anywhere turns that step
    ' into 0.
    afOutput = ForBars(afInput.Length, nStart + nPeriods, nEnd, Function(i) (SafeDivide(SafeDivide(afInput(i), afInput(i - nPeriods)), SafeDivide(afReference(i), afReference(i - nPeriods))) - dLess) * dScale)
    Return True
  End Function

  ''' <summary>Least-squares line of the last nPeriods bars, its value at each bar (the moving end point).</summary>
  Public Function indLinearRegressionCurve(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' Part 0 is the fitted line's value at the window's last bar.
    afOutput = OverWindows(afInput, nStart, nEnd, nPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 0)) : Return True
  End Function

  ''' <summary>The straight least-squares line through the last nPeriods bars of the range; bars before it stay 0.</summary>
  Public Function indLinearRegressionLine(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    ' n0 is the first bar of the single window at the end of the range.
    Dim n0 As Integer = nEnd - nPeriods + 1
    ' When the range is shorter than nPeriods the output is all 0. Otherwise each bar from n0 gets
    ' intercept + slope * (bars from n0), with the fit recomputed for every bar. Bars before n0
    ' stay 0.
    afOutput = If(n0 < nStart, New Single(afInput.Length - 1) {}, ForBars(afInput.Length, n0, nEnd, Function(i) LinearRegression(afInput, n0, nEnd, 2) + LinearRegression(afInput, n0, nEnd, 1) * (i - n0)))
    Return True
  End Function

  ''' <summary>Slope of the nPeriods least-squares line, and its value at the window's first bar (intercept).</summary>
  Public Function indLinearRegressionSlope(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nPeriods As Integer, ByVal afInput() As Single, ByRef afSlope() As Single, ByRef afIntercept() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afInput) Then Return False
    afSlope = OverWindows(afInput, nStart, nEnd, nPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 1))
    ' The intercept is the line's value at the window's first bar, not at the bar itself. For 2,
    ' 4, 6 the slope is 2 and the intercept is 2.
    afIntercept = OverWindows(afInput, nStart, nEnd, nPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 2)) : Return True
  End Function

  ''' <summary>Slope's nMAPeriods1 simple average less its nMAPeriods2 simple average.</summary>
  Public Function indLinearRegressionSlopeHistogram(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods, nMAPeriods1, nMAPeriods2}, afInput) Then Return False
    ' The slopes start at n0, the first full window, and both averages of the slope start from
    ' there.
    Dim afS() As Single = OverWindows(afInput, nStart, nEnd, nPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 1)), n0 As Integer = nStart + nPeriods - 1
    ' The difference starts where the longer of the two averages first has a value.
    afOutput = Diff(Sma(afS, n0, nEnd, nMAPeriods1), Sma(afS, n0, nEnd, nMAPeriods2), n0 + Max(nMAPeriods1, nMAPeriods2) - 1, nEnd) : Return True
  End Function

  ''' <summary>The nPeriods least-squares line carried one bar ahead.</summary>
  Public Function indTimeSeriesForecast(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods}, afInput) Then Return False
    ' Part 3 extends the fitted line one bar past the window's end: for 2, 4, 6 the forecast is 8.
    afOutput = OverWindows(afInput, nStart, nLast, nPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 3)) : Return True
  End Function

  ''' <summary>Chande's forecast oscillator: 100 * (value - the bar before's forecast) / value, and its nPeriods2 EMA as trigger.</summary>
  Public Function indForecastOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal afInput() As Single, ByRef afOscillator() As Single, ByRef afTrigger() As Single) As Boolean
    Dim nLast As Integer, afTSF() As Single = Nothing
    ' This function's own check runs first, so a bad nPeriods2 fails before any forecast is worked
    ' out. The forecast call then repeats the same checks and passes.
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods1, nPeriods2}, afInput) OrElse Not indTimeSeriesForecast(nStart, nEnd, nPeriods1, afInput, afTSF) Then Return False
    ' Each bar is compared with the forecast made on the bar before. The first forecast is at
    ' nStart + nPeriods1 - 1, so the oscillator starts one bar later. A value of 10 against a
    ' forecast of 9.5 gives 5.
    afOscillator = ForBars(afInput.Length, nStart + nPeriods1, nLast, Function(i) 100 * SafeDivide(afInput(i) - afTSF(i - 1), afInput(i)))
    ' The trigger EMA is seeded on the oscillator's first bar.
    afTrigger = Ema(afOscillator, nStart + nPeriods1, nLast, nPeriods2) : Return True
  End Function

  ''' <summary>Middle: nSmoothingPeriods average of the nLRPeriods regression end point; bands two smoothed standard errors away; all moved nOffset bars forward.</summary>
  Public Function indStandardErrorBands(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afInput() As Single, ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer, ByRef afLower() As Single, ByRef afMiddle() As Single, ByRef afUpper() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nLRPeriods, nSmoothingPeriods}, afInput) Then Return False
    ' n0 is the first regression end point and n1 the first smoothed one. With 21 and 3 periods
    ' they are nStart + 20 and nStart + 22.
    Dim n0 As Integer = nStart + nLRPeriods - 1, n1 As Integer = n0 + nSmoothingPeriods - 1
    ' Part 0 is the regression end point, averaged over nSmoothingPeriods from n0.
    Dim afM() As Single = Sma(OverWindows(afInput, nStart, nEnd, nLRPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 0)), n0, nEnd, nSmoothingPeriods)
    ' Part 4 is the standard error: the root of the squared residuals over n - 2, or 0 for windows
    ' of two bars or fewer. It is smoothed exactly like the middle, so the two line up bar for
    ' bar.
    Dim afSE() As Single = Sma(OverWindows(afInput, nStart, nEnd, nLRPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 4)), n0, nEnd, nSmoothingPeriods)
    ' All three lines are moved by the same nOffset, starting from n1.
    afMiddle = Shift(afM, n1, nEnd, nOffset)
    afUpper = Shift(ForBars(afInput.Length, n1, nEnd, Function(i) afM(i) + 2 * afSE(i)), n1, nEnd, nOffset)
    afLower = Shift(ForBars(afInput.Length, n1, nEnd, Function(i) afM(i) - 2 * afSE(i)), n1, nEnd, nOffset)
    Return True
  End Function

#End Region

#Region "High, low, close and volume"

  Public Function indMedianPrice(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow) Then Return False
    afOutput = ForBars(afHigh.Length, nStart, nEnd, Function(i) (afHigh(i) + afLow(i)) / 2) : Return True
  End Function

  Public Function indTypicalPrice(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow, afClose) Then Return False
    ' This is the plain mean of high, low and close, with no smoothing.
    afOutput = ForBars(afHigh.Length, nStart, nEnd, Function(i) (afHigh(i) + afLow(i) + afClose(i)) / 3) : Return True
  End Function

  ''' <summary>(High + Low + 2 * Close) / 4.</summary>
  Public Function indWeightedClose(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow, afClose) Then Return False
    ' The close counts twice: high 12, low 8 and close 11 give 42 / 4 = 10.5.
    afOutput = ForBars(afHigh.Length, nStart, nEnd, Function(i) (afHigh(i) + afLow(i) + 2 * afClose(i)) / 4) : Return True
  End Function

  ''' <summary>High - Low.</summary>
  Public Function indTradingRange(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow) Then Return False
    afOutput = ForBars(afHigh.Length, nStart, nEnd, Function(i) afHigh(i) - afLow(i)) : Return True
  End Function

  ''' <summary>The range stretched to the close before (true range).</summary>
  Public Function indTradingRangeToClose(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow, afClose) Then Return False
    ' TrueRange treats bar nStart as having no close before it. Its value there is High - Low,
    ' even when data exists before the range.
    afOutput = TrueRange(afHigh, afLow, afClose, nStart, nEnd) : Return True
  End Function

  ''' <summary>Wilder's average true range over nPeriods.</summary>
  Public Function indWildersVolatility(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    ' The smoothing from nStart includes that first bar's High - Low. The first value is at nStart
    ' + nPeriods - 1.
    afOutput = WilderSmooth(TrueRange(afHigh, afLow, afClose, nStart, nEnd), nStart, nEnd, nPeriods) : Return True
  End Function

  ''' <summary>True range / the average true range of the bar before.</summary>
  Public Function indVolatilityRatio(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    Dim afTR() As Single = TrueRange(afHigh, afLow, afClose, nStart, nEnd), afATR() As Single = WilderSmooth(afTR, nStart, nEnd, nPeriods)
    ' Output starts at nStart + nPeriods, so the ATR of the bar before always exists. A true range
    ' of 3 against an ATR of 1.5 gives 2.
    afOutput = ForBars(afHigh.Length, nStart + nPeriods, nEnd, Function(i) SafeDivide(afTR(i), afATR(i - 1))) : Return True
  End Function

  ''' <summary>100 * average true range (nPeriods1) / simple average of the close (nPeriods2).</summary>
  Public Function indVolatilityPriceRatio(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afHigh, afLow, afClose) Then Return False
    Dim afATR() As Single = WilderSmooth(TrueRange(afHigh, afLow, afClose, nStart, nEnd), nStart, nEnd, nPeriods1), afMA() As Single = Sma(afClose, nStart, nEnd, nPeriods2)
    ' The ATR is first valid at nStart + nPeriods1 - 1 and the average at nStart + nPeriods2 - 1,
    ' and output starts at the later of the two. An ATR of 2 on an average close of 50 gives 4.
    afOutput = ForBars(afHigh.Length, nStart + Max(nPeriods1, nPeriods2) - 1, nEnd, Function(i) 100 * SafeDivide(afATR(i), afMA(i))) : Return True
  End Function

  ''' <summary>The bar's move from open to close in average true ranges (nPeriods1, bar before), averaged over nPeriods2.</summary>
  Public Function indVolatilityBreakout(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afOpen, afHigh, afLow, afClose) Then Return False
    Dim afATR() As Single = WilderSmooth(TrueRange(afHigh, afLow, afClose, nStart, nEnd), nStart, nEnd, nPeriods1)
    ' The open-to-close move is scaled by the ATR of the bar before, from nStart + nPeriods1. Its
    ' nPeriods2 average is first at nStart + nPeriods1 + nPeriods2 - 1.
    afOutput = Sma(ForBars(afOpen.Length, nStart + nPeriods1, nEnd, Function(i) SafeDivide(afClose(i) - afOpen(i), afATR(i - 1))), nStart + nPeriods1, nEnd, nPeriods2) : Return True
  End Function

  ''' <summary>Bands fRange average true ranges (nPeriods, bar before) above and below the close before, which is the middle.</summary>
  Public Function indVolatilityBreakoutRange(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fRange As Single, ByRef afUpper() As Single, ByRef afLower() As Single, ByRef afMiddle() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    ' n0 is the first bar whose previous bar has an ATR.
    Dim afATR() As Single = WilderSmooth(TrueRange(afHigh, afLow, afClose, nStart, nEnd), nStart, nEnd, nPeriods), n0 As Integer = nStart + nPeriods
    ' With a close before of 100, an ATR of 2 and fRange 1.5, the upper band is 103 and the lower
    ' band 97.
    afUpper = ForBars(afHigh.Length, n0, nEnd, Function(i) afClose(i - 1) + fRange * afATR(i - 1))
    afLower = ForBars(afHigh.Length, n0, nEnd, Function(i) afClose(i - 1) - fRange * afATR(i - 1))
    afMiddle = ForBars(afHigh.Length, n0, nEnd, Function(i) afClose(i - 1)) : Return True
  End Function

  ''' <summary>Keltner: middle the simple average of the typical price, bands one average range (High - Low) above and below.</summary>
  Public Function indKeltnerChannel(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
    Dim nEnd As Integer, afTP() As Single = Nothing, afRange() As Single = Nothing
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    ' The arguments are already checked, and these calls take the same series and range with no
    ' periods. They cannot fail, so their results are used unchecked.
    indTypicalPrice(nStart, nCount, afHigh, afLow, afClose, afTP) : indTradingRange(nStart, nCount, afHigh, afLow, afRange)
    ' Both averages start at nStart, so the middle and the band width share their first bar,
    ' nStart + nPeriods - 1.
    Dim afM() As Single = Sma(afTP, nStart, nEnd, nPeriods), afR() As Single = Sma(afRange, nStart, nEnd, nPeriods)
    afUpper = ForBars(afHigh.Length, nStart + nPeriods - 1, nEnd, Function(i) afM(i) + afR(i))
    afLower = ForBars(afHigh.Length, nStart + nPeriods - 1, nEnd, Function(i) afM(i) - afR(i)) : Return True
  End Function

  ''' <summary>Williams %R: -100 * (highest high - close) / (highest high - lowest low) over nPeriods.</summary>
  Public Function indWillR(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    ' A highest high of 12, a lowest low of 8 and a close of 11 give -100 * 1 / 4 = -25. A flat
    ' window gives 0.
    afOutput = ForBars(afHigh.Length, nStart + nPeriods - 1, nEnd, Function(i) -100 * SafeDivide(HighestOf(afHigh, i - nPeriods + 1, i) - afClose(i), HighestOf(afHigh, i - nPeriods + 1, i) - LowestOf(afLow, i - nPeriods + 1, i)))
    Return True
  End Function

  ''' <summary>%K: 100 * (close - lowest low) / (highest high - lowest low) over nKPeriods, averaged over nKSlowingPeriods; %D its nDPeriods average.</summary>
  Public Function indStochastic(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nKPeriods As Integer, ByVal nKSlowingPeriods As Integer, ByVal nDPeriods As Integer, ByRef afPercK() As Single, ByRef afPercD() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nKPeriods, nKSlowingPeriods, nDPeriods}, afHigh, afLow, afClose) Then Return False
    ' n0 is the first bar with nKPeriods bars of highs and lows.
    Dim n0 As Integer = nStart + nKPeriods - 1
    ' A close of 11 in a window whose low is 8 and high is 12 gives 75. A flat window gives 0.
    Dim afFast() As Single = ForBars(afHigh.Length, n0, nEnd, Function(i) 100 * SafeDivide(afClose(i) - LowestOf(afLow, i - nKPeriods + 1, i), HighestOf(afHigh, i - nKPeriods + 1, i) - LowestOf(afLow, i - nKPeriods + 1, i)))
    ' The slowed %K is first valid at n0 + nKSlowingPeriods - 1.
    afPercK = Sma(afFast, n0, nEnd, nKSlowingPeriods)
    ' %D starts from the slowed %K's first value. With 14, 3, 3, %K starts at nStart + 15 and %D
    ' at nStart + 17.
    afPercD = Sma(afPercK, n0 + nKSlowingPeriods - 1, nEnd, nDPeriods) : Return True
  End Function

  ''' <summary>Lambert's CCI: (typical price - its average) / (0.015 * mean deviation) over nPeriods.</summary>
  Public Function indCCI(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer, afTP() As Single = Nothing
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    ' This cannot fail, for the same reason as in indKeltnerChannel.
    indTypicalPrice(nStart, nCount, afHigh, afLow, afClose, afTP)
    ' The window mean is recomputed inside the deviation average. Typical prices 10, 11, 12 have
    ' mean 11 and mean deviation 2/3, giving (12 - 11) / (0.015 * 0.667) = 100.
    afOutput = OverWindows(afTP, nStart, nEnd, nPeriods, Function(x, i0, i1) SafeDivide(x(i1) - Mean(x, i0, i1), 0.015 * Enumerable.Range(i0, i1 - i0 + 1).Average(Function(i) Abs(x(i) - Mean(x, i0, i1)))))
    Return True
  End Function

  ''' <summary>Trading channel index as its callers describe it: SMA = nPeriods1 average of the typical price,
  ''' MD = mean of |typical price - SMA| over nPeriods2 bars, TCI = (close - SMA) / (0.015 * MD).</summary>
  Public Function indTradingChannelIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer, afTP() As Single = Nothing
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afHigh, afLow, afClose) Then Return False
    indTypicalPrice(nStart, nCount, afHigh, afLow, afClose, afTP)
    ' nFirst is the first bar of the nPeriods1 average of the typical price.
    Dim nFirst As Integer = nStart + nPeriods1 - 1
    Dim afSMA() As Single = Sma(afTP, nStart, nEnd, nPeriods1)
    ' Each deviation is measured against that bar's own average, and nPeriods2 of them are
    ' averaged. The result is first valid at nFirst + nPeriods2 - 1.
    Dim afMD() As Single = OverWindows(ForBars(afHigh.Length, nFirst, nEnd, Function(i) Abs(afTP(i) - afSMA(i))), nFirst, nEnd, nPeriods2, AddressOf Mean)
    ' The close, not the typical price, is compared with the average here, and a mean deviation of
    ' 0 gives 0.
    afOutput = ForBars(afHigh.Length, nFirst + nPeriods2 - 1, nEnd, Function(i) SafeDivide(afClose(i) - afSMA(i), 0.015 * afMD(i))) : Return True
  End Function

  ''' <summary>Choppiness: 100 * log10(sum of true ranges / (highest high - lowest low)) / log10(nPeriods).</summary>
  Public Function indChoppiness(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    Dim afTR() As Single = TrueRange(afHigh, afLow, afClose, nStart, nEnd)
    ' Ten bars whose true ranges sum to 100 inside a high-low span of 10 give 100 * log10(10) /
    ' log10(10) = 100. nPeriods 1 gives 0, since log10(1) is 0 and SafeDivide catches it.
    afOutput = ForBars(afHigh.Length, nStart + nPeriods - 1, nEnd, Function(i) 100 * SafeDivide(Log10(SafeDivide(SumOf(afTR, i - nPeriods + 1, i), HighestOf(afHigh, i - nPeriods + 1, i) - LowestOf(afLow, i - nPeriods + 1, i))), Log10(nPeriods)))
    Return True
  End Function

  ''' <summary>Ultimate oscillator: buying pressure / true range summed over three periods, weighted 4:2:1.</summary>
  Public Function indUltimateOscillator(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2, nPeriods3}, afHigh, afLow, afClose) Then Return False
    ' Buying pressure starts at nStart + 1 because it needs the close before. The true range array
    ' starts at nStart.
    Dim afBP() As Single = ForBars(afHigh.Length, nStart + 1, nEnd, Function(i) afClose(i) - Min(afLow(i), afClose(i - 1))), afTR() As Single = TrueRange(afHigh, afLow, afClose, nStart, nEnd)
    ' A is the ratio of summed pressure to summed true range over the n bars ending at i.
    Dim A As Func(Of Integer, Integer, Double) = Function(i, n) SafeDivide(SumOf(afBP, i - n + 1, i), SumOf(afTR, i - n + 1, i))
    ' Output starts at nStart plus the longest period, so every window lies at or after nStart +
    ' 1, where pressure exists. Ratios 0.6, 0.5 and 0.4 give 100 * (2.4 + 1 + 0.4) / 7 = 54.29.
    afOutput = ForBars(afHigh.Length, nStart + Max(nPeriods1, Max(nPeriods2, nPeriods3)), nEnd, Function(i) 100 * (4 * A(i, nPeriods1) + 2 * A(i, nPeriods2) + A(i, nPeriods3)) / 7)
    Return True
  End Function

  ''' <summary>Directional movement (Wilder): +DI, -DI, ADX (Wilder average of DX) and ADXR (ADX averaged with ADX nPeriods bars before).</summary>
  Public Function indADX(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afADX() As Single, ByRef afADXR() As Single, ByRef afPlusDI() As Single, ByRef afMinusDI() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose) Then Return False
    ' s1 skips bar nStart, whose moves would need the bar before.
    Dim n As Integer = afHigh.Length, s1 As Integer = nStart + 1
    ' The true range is smoothed from s1, leaving out nStart's High - Low, so it lines up with the
    ' moves. Its first value is at nStart + nPeriods.
    Dim afTR() As Single = WilderSmooth(TrueRange(afHigh, afLow, afClose, nStart, nEnd), s1, nEnd, nPeriods)
    ' +DM is the rise of the high when it beats both the fall of the low and 0, and 0 otherwise.
    ' -DM below mirrors it, so at most one of them is non-zero on a bar, and equal moves give both
    ' 0.
    Dim afP() As Single = WilderSmooth(ForBars(n, s1, nEnd, Function(i) If(afHigh(i) - afHigh(i - 1) > Max(afLow(i - 1) - afLow(i), 0), afHigh(i) - afHigh(i - 1), 0)), s1, nEnd, nPeriods)
    Dim afM() As Single = WilderSmooth(ForBars(n, s1, nEnd, Function(i) If(afLow(i - 1) - afLow(i) > Max(afHigh(i) - afHigh(i - 1), 0), afLow(i - 1) - afLow(i), 0)), s1, nEnd, nPeriods)
    ' The DI lines start at nStart + nPeriods, the first smoothed bar.
    afPlusDI = ForBars(n, nStart + nPeriods, nEnd, Function(i) 100 * SafeDivide(afP(i), afTR(i)))
    afMinusDI = ForBars(n, nStart + nPeriods, nEnd, Function(i) 100 * SafeDivide(afM(i), afTR(i)))
    ' These copies exist because a VB lambda cannot use a ByRef parameter.
    Dim afPD() As Single = afPlusDI, afMD() As Single = afMinusDI
    ' DX is 100 * |+DI - -DI| / (+DI + -DI): +DI 30 and -DI 10 give 50. Its Wilder average is
    ' first at nStart + 2 * nPeriods - 1.
    afADX = WilderSmooth(ForBars(n, nStart + nPeriods, nEnd, Function(i) 100 * SafeDivide(Abs(afPD(i) - afMD(i)), afPD(i) + afMD(i))), nStart + nPeriods, nEnd, nPeriods)
    ' The copy lets the ADXR lambda read the ADX without touching the ByRef parameter.
    Dim afA() As Single = afADX
    ' ADXR needs the ADX from nPeriods bars back, so it starts at nStart + 3 * nPeriods - 1, which
    ' is nStart + 41 for 14 periods.
    afADXR = ForBars(n, nStart + 3 * nPeriods - 1, nEnd, Function(i) (afA(i) + afA(i - nPeriods)) / 2) : Return True
  End Function

  Public Function indDirectionalIndexPlus(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByRef afOutput() As Single) As Boolean
    Dim afADX() As Single = Nothing, afADXR() As Single = Nothing, afMinus() As Single = Nothing
    ' This turns nEnd into a count and keeps only +DI. The other three outputs are discarded.
    Return indADX(nStart, nEnd - nStart + 1, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afOutput, afMinus)
  End Function

  Public Function indDirectionalIndexMinus(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByRef afOutput() As Single) As Boolean
    Dim afADX() As Single = Nothing, afADXR() As Single = Nothing, afPlus() As Single = Nothing
    ' This keeps only -DI, in the same way.
    Return indADX(nStart, nEnd - nStart + 1, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afPlus, afOutput)
  End Function

  ''' <summary>Wilder's commodity selection index: ADXR * ATR * (big point value / sqrt(margin)) / (150 + commission) * 100.</summary>
  Public Function indCommoditySelectionIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal dMargin As Double, ByVal dPriceFactor As Double, ByVal nPeriods As Integer, ByVal fCommission As Single, ByRef afOutput() As Single) As Boolean
    Dim afADX() As Single = Nothing, afADXR() As Single = Nothing, afP() As Single = Nothing, afM() As Single = Nothing, afATR() As Single = Nothing
    ' A margin of 0 or below is rejected before Sqrt sees it. Once indADX has passed,
    ' indWildersVolatility gets the same arguments and passes too.
    If dMargin <= 0 OrElse Not indADX(nStart, nCount, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afP, afM) OrElse _
       Not indWildersVolatility(nStart, nCount, afHigh, afLow, afClose, nPeriods, afATR) Then Return False
    ' Output starts where ADXR starts, and the ATR is valid well before that. ADXR 30, ATR 2,
    ' price factor 50, margin 2500 and commission 0 give 30 * 2 * 50 / 50 / 150 * 100 = 40.
    afOutput = ForBars(afHigh.Length, nStart + 3 * nPeriods - 1, nStart + nCount - 1, Function(i) afADXR(i) * afATR(i) * dPriceFactor / Sqrt(dMargin) / (150 + fCommission) * 100)
    Return True
  End Function

  ''' <summary>Random walk index over nLBMin to nLBMax bars: (high - low k bars before) / (average true range * sqrt(k)), the largest; low the mirror; third output high less low.</summary>
  Public Function indRandomWalk(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nLBMin As Integer, ByVal nLBMax As Integer, ByRef afRWIHigh() As Single, ByRef afRWILow() As Single, ByRef afRWIDiff() As Single) As Boolean
    Dim nEnd As Integer
    ' Passing nLBMax - nLBMin + 1 as a period makes the check reject nLBMax below nLBMin.
    If InvalidArguments(nStart, nCount, nEnd, {nLBMin, nLBMax - nLBMin + 1}, afHigh, afLow, afClose) Then Return False
    Dim afTR() As Single = TrueRange(afHigh, afLow, afClose, nStart, nEnd)
    ' k runs from nLBMin to nLBMax, capped at the bars since nStart so the lookback stays in
    ' range. Each k's move is divided by the mean true range of the last k bars times sqrt(k), and
    ' the largest result wins. A high of 110 against a low of 100 four bars back, with mean true
    ' range 2.5, gives 10 / 5 = 2.
    Dim R As Func(Of Integer, Boolean, Double) = Function(i, bHigh) Enumerable.Range(nLBMin, Min(nLBMax, i - nStart) - nLBMin + 1).Max(Function(k) _
      SafeDivide(If(bHigh, afHigh(i) - afLow(i - k), afHigh(i - k) - afLow(i)), Mean(afTR, i - k + 1, i) * Sqrt(k)))
    ' Both lines start at nStart + nLBMin, the first bar with a lookback of nLBMin bars.
    afRWIHigh = ForBars(afHigh.Length, nStart + nLBMin, nEnd, Function(i) R(i, True))
    afRWILow = ForBars(afHigh.Length, nStart + nLBMin, nEnd, Function(i) R(i, False))
    Dim afH() As Single = afRWIHigh, afL() As Single = afRWILow
    ' Bars before nStart + nLBMin are 0 in both lines, and so 0 in the difference.
    afRWIDiff = Diff(afH, afL, nStart, nEnd) : Return True
  End Function

  ''' <summary>Parabolic SAR (Wilder), starting long at the first bar's low; fSARStep the acceleration step, fSARMax its limit.</summary>
  Public Function indParabolicSAR(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal fSARStep As Single, ByVal fSARMax As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    ' Only the step is checked. fSARMax is used solely as the cap each time the factor grows.
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow, afClose) OrElse fSARStep <= 0 Then Return False
    ' The SAR starts long, with the acceleration factor at one step.
    Dim bLong As Boolean = True, dSAR As Double, dEP As Double, dAF As Double = fSARStep
    afOutput = New Single(afHigh.Length - 1) {}
    For i As Integer = nStart To nEnd
      If i = nStart Then
        ' On the first bar the SAR sits at the bar's low and the extreme point at its high.
        dSAR = afLow(i) : dEP = afHigh(i)
      Else
        ' j is two bars back, held at nStart on the second bar.
        Dim j As Integer = Max(i - 2, nStart)
        ' The SAR moves toward the extreme point by the factor: SAR 100, extreme 110 and factor
        ' 0.02 give 100.2.
        dSAR += dAF * (dEP - dSAR)
        ' A long SAR may not rise above the lows of the last two bars, and a short SAR may not
        ' fall below their highs.
        dSAR = If(bLong, Min(dSAR, Min(afLow(i - 1), afLow(j))), Max(dSAR, Max(afHigh(i - 1), afHigh(j))))
        ' A bar that breaks through the SAR reverses the side. The SAR jumps to the old extreme,
        ' the extreme resets to the bar's high or low on the new side, and the factor drops back
        ' to one step.
        If If(bLong, afLow(i) < dSAR, afHigh(i) > dSAR) Then
          bLong = Not bLong : dSAR = dEP : dEP = If(bLong, afHigh(i), afLow(i)) : dAF = fSARStep
        ElseIf If(bLong, afHigh(i) > dEP, afLow(i) < dEP) Then
          dEP = If(bLong, afHigh(i), afLow(i)) : dAF = Min(dAF + fSARStep, fSARMax)
        End If
      End If
      ' The output is the SAR after this bar's update, reversals included.
      afOutput(i) = dSAR
    Next
    Return True
  End Function

  ''' <summary>Wilder's accumulation swing index: swing index 50 * (C - Cp + (C - O) / 2 + (Cp - Op) / 4) / R * K / limit move, summed over nPeriods.</summary>
  Public Function indAccumulationSwingIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fLimitMove As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    ' The limit move must be positive, since it is a divisor.
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afOpen, afHigh, afLow, afClose) OrElse fLimitMove <= 0 Then Return False
    Dim afSI() As Single = ForBars(afOpen.Length, nStart + 1, nEnd, Function(i)
      ' k1 and k2 measure the high and the low from the close before, k3 is the bar's range, and
      ' dCO is a quarter of the previous bar's open-to-close distance.
      Dim k1 As Double = Abs(afHigh(i) - afClose(i - 1)), k2 As Double = Abs(afLow(i) - afClose(i - 1)), k3 As Double = afHigh(i) - afLow(i), dCO As Double = Abs(afClose(i - 1) - afOpen(i - 1)) / 4
      ' R follows the largest of k1, k2 and k3, tested in that order, so ties go to k1 first and
      ' then to k2.
      Dim r As Double = If(k1 >= k2 AndAlso k1 >= k3, k1 - k2 / 2 + dCO, If(k2 >= k1 AndAlso k2 >= k3, k2 - k1 / 2 + dCO, k3 + dCO))
      ' K is the larger of k1 and k2. An R of 0 makes the bar's swing index 0.
      Return 50 * SafeDivide(afClose(i) - afClose(i - 1) + (afClose(i) - afOpen(i)) / 2 + (afClose(i - 1) - afOpen(i - 1)) / 4, r) * Max(k1, k2) / fLimitMove
    End Function)
    ' The swing index starts at nStart + 1, and its nPeriods sums are first at nStart + nPeriods.
    afOutput = OverWindows(afSI, nStart + 1, nEnd, nPeriods, AddressOf SumOf) : Return True
  End Function

  ''' <summary>Balance of power: (close - open) / (high - low), averaged over nPeriods.</summary>
  Public Function indBalanceOfPower(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afOpen, afHigh, afLow, afClose) Then Return False
    ' Close 11, open 10, high 12 and low 9 give 1 / 3, and a bar with no range gives 0. The
    ' average is first at nStart + nPeriods - 1.
    afOutput = Sma(ForBars(afOpen.Length, nStart, nEnd, Function(i) SafeDivide(afClose(i) - afOpen(i), afHigh(i) - afLow(i))), nStart, nEnd, nPeriods) : Return True
  End Function

  ''' <summary>Elder's bull power: high less the nPeriods EMA of the close.</summary>
  Public Function indBullPower(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afClose) Then Return False
    ' The EMA is seeded at nStart, so every bar in the range is filled.
    afOutput = Diff(afHigh, Ema(afClose, nStart, nEnd, nPeriods), nStart, nEnd) : Return True
  End Function

  ''' <summary>Elder's bear power: low less the nPeriods EMA of the close.</summary>
  Public Function indBearPower(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    ' Passing the lows where the highs are taken gives the low less the close's EMA, with the same
    ' rules.
    Return indBullPower(nStart, nCount, afLow, afClose, nPeriods, afOutput)
  End Function

  ''' <summary>Chaikin volatility: percent change over nPeriods bars of the nPeriods EMA of High - Low.</summary>
  Public Function indChaikinVolatility(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer, afRange() As Single = Nothing
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow) Then Return False
    ' This cannot fail, for the same reason as in indKeltnerChannel.
    indTradingRange(nStart, nCount, afHigh, afLow, afRange)
    ' The rate of change checks the range again against the EMA array, which has the highs'
    ' length, and starts at nStart + nPeriods. An EMA of 2.2 against 2.0 nPeriods bars earlier
    ' gives 10.
    Return indPriceRateOfChange(nStart, nCount, Ema(afRange, nStart, nEnd, nPeriods), nPeriods, afOutput)
  End Function

  ''' <summary>Mass index: sum over nPeriods2 of EMA(High - Low) / EMA(EMA(High - Low)), both EMAs over nPeriods1.</summary>
  Public Function indMassIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer, afRange() As Single = Nothing
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods1, nPeriods2}, afHigh, afLow) Then Return False
    indTradingRange(nStart, nCount, afHigh, afLow, afRange)
    ' Both EMAs start at nStart, the second seeded with the first's value. The ratio therefore
    ' begins at 1, and steady ranges keep it at 1.
    Dim afE1() As Single = Ema(afRange, nStart, nEnd, nPeriods1), afE2() As Single = Ema(afE1, nStart, nEnd, nPeriods1)
    ' With steady ranges, a sum over 25 bars gives 25. The first sum is at nStart + nPeriods2 - 1.
    afOutput = OverWindows(ForBars(afHigh.Length, nStart, nEnd, Function(i) SafeDivide(afE1(i), afE2(i))), nStart, nEnd, nPeriods2, AddressOf SumOf) : Return True
  End Function

  ''' <summary>Inertia: nMovAvgPeriods regression end point of the relative volatility index of highs and lows (their mean).</summary>
  Public Function indInertia(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nRVIPeriods, nStdDevs, nMovAvgPeriods}, afHigh, afLow) Then Return False
    ' Highs and lows each go through the same relative volatility index, and the two results are
    ' averaged.
    Dim afH() As Single = RelVolatilityIndex(afHigh, nStart, nEnd, nRVIPeriods, nStdDevs), afL() As Single = RelVolatilityIndex(afLow, nStart, nEnd, nRVIPeriods, nStdDevs)
    ' n0 is the index's first bar. With nStdDevs 10 and nRVIPeriods 14 it is nStart + 22.
    Dim n0 As Integer = nStart + Max(nStdDevs - 1, 1) + nRVIPeriods - 1
    ' The regression end point over nMovAvgPeriods is first at n0 + nMovAvgPeriods - 1.
    afOutput = OverWindows(ForBars(afHigh.Length, n0, nEnd, Function(i) (afH(i) + afL(i)) / 2), n0, nEnd, nMovAvgPeriods, Function(x, i0, i1) LinearRegression(x, i0, i1, 0)) : Return True
  End Function

  ''' <summary>Accumulation/distribution: running total of volume * ((C - L) - (H - C)) / (H - L).</summary>
  Public Function indAccumDist(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow, afClose, afVolume) Then Return False
    ' The running total starts at nStart. A close at the high adds the full volume, a close at the
    ' low takes it away, and a close at the middle adds 0.
    afOutput = RunningTotal(MoneyFlowVolume(afHigh, afLow, afClose, afVolume, nStart, nEnd), nStart, nEnd) : Return True
  End Function

  ''' <summary>Chaikin oscillator: 3-bar less 10-bar EMA of the accumulation/distribution line.</summary>
  Public Function indChaikinOsc(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim afAD() As Single = Nothing
    If Not indAccumDist(nStart, nCount, afHigh, afLow, afClose, afVolume, afAD) Then Return False
    ' The A/D line has the highs' length, so indMACD passes its checks, and the periods 3 and 10
    ' are fixed.
    Return indMACD(nStart, nCount, afAD, 3, 10, afOutput)
  End Function

  ''' <summary>Chaikin money flow: money flow volume summed over nPeriods / volume summed over nPeriods.</summary>
  Public Function indChaikinMoneyFlow(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nPeriods As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose, afVolume) Then Return False
    Dim afMF() As Single = MoneyFlowVolume(afHigh, afLow, afClose, afVolume, nStart, nEnd)
    ' This starts at nStart + nPeriods - 1. A window whose volume sums to 0 gives 0.
    afOutput = ForBars(afHigh.Length, nStart + nPeriods - 1, nEnd, Function(i) SafeDivide(SumOf(afMF, i - nPeriods + 1, i), SumOf(afVolume, i - nPeriods + 1, i))) : Return True
  End Function

  ''' <summary>Money flow index: 100 - 100 / (1 + rising / falling money flow (typical price * volume)) over nPeriods.</summary>
  Public Function indMoneyFlowIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer, afTP() As Single = Nothing
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afClose, afVolume) Then Return False
    indTypicalPrice(nStart, nCount, afHigh, afLow, afClose, afTP)
    ' Flow is rising when the typical price beats the bar before, from nStart + 1. An unchanged
    ' typical price adds to neither side.
    Dim afUp() As Single = ForBars(afHigh.Length, nStart + 1, nEnd, Function(i) If(afTP(i) > afTP(i - 1), afTP(i) * afVolume(i), 0))
    Dim afDn() As Single = ForBars(afHigh.Length, nStart + 1, nEnd, Function(i) If(afTP(i) < afTP(i - 1), afTP(i) * afVolume(i), 0))
    ' Output starts at nStart + nPeriods, the first full window of flows. No falling flow gives
    ' 100, and rising 300 against falling 100 gives 75.
    afOutput = ForBars(afHigh.Length, nStart + nPeriods, nEnd, Function(i) If(SumOf(afDn, i - nPeriods + 1, i) = 0, 100, 100 - 100 / (1 + SumOf(afUp, i - nPeriods + 1, i) / SumOf(afDn, i - nPeriods + 1, i))))
    Return True
  End Function

  ''' <summary>Ease of movement: move of the midpoint * (High - Low) * 10000 / volume, averaged over nPeriods.</summary>
  Public Function indEaseOfMovement(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afHigh, afLow, afVolume) Then Return False
    ' The midpoint move times the range times 10000, over the volume, starts at nStart + 1. A bar
    ' with zero volume gives 0. The average is first at nStart + nPeriods.
    afOutput = Sma(ForBars(afHigh.Length, nStart + 1, nEnd, Function(i) SafeDivide(((afHigh(i) + afLow(i)) - (afHigh(i - 1) + afLow(i - 1))) / 2 * (afHigh(i) - afLow(i)) * 10000, afVolume(i))), nStart + 1, nEnd, nPeriods)
    Return True
  End Function

  ''' <summary>Market facilitation index: (High - Low) / volume.</summary>
  Public Function indMarketFacilitationIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afHigh, afLow, afVolume) Then Return False
    ' A bar with zero volume gives 0.
    afOutput = ForBars(afHigh.Length, nStart, nEnd, Function(i) SafeDivide(afHigh(i) - afLow(i), afVolume(i))) : Return True
  End Function

  ''' <summary>Force index: (close - close before) * volume.</summary>
  Public Function indForceIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afClose, afVolume) Then Return False
    ' This starts at nStart + 1, the first bar with a close before.
    afOutput = ForBars(afClose.Length, nStart + 1, nEnd, Function(i) (afClose(i) - afClose(i - 1)) * afVolume(i)) : Return True
  End Function

  ''' <summary>On-balance volume: running total adding the volume of up closes and taking that of down closes.</summary>
  Public Function indOnBalanceVol(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afClose, afVolume) Then Return False
    ' Bar nStart is 0 in the change array, so the total starts at 0 there. An unchanged close adds
    ' nothing, since Sign gives 0.
    afOutput = RunningTotal(ForBars(afClose.Length, nStart + 1, nEnd, Function(i) Sign(afClose(i) - afClose(i - 1)) * afVolume(i)), nStart, nEnd) : Return True
  End Function

  ''' <summary>Negative volume index from 1000: moves with the close's percent change on bars whose volume fell.</summary>
  Public Function indNegVolumeIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afClose, afVolume) Then Return False
    ' nDir -1 makes the index follow bars whose volume is below the bar before's.
    afOutput = VolIndex(afClose, afVolume, nStart, nEnd, -1) : Return True
  End Function

  ''' <summary>Positive volume index from 1000: moves with the close's percent change on bars whose volume rose.</summary>
  Public Function indPosVolumeIndex(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {}, afClose, afVolume) Then Return False
    ' nDir 1 makes the index follow bars whose volume is above the bar before's.
    afOutput = VolIndex(afClose, afVolume, nStart, nEnd, 1) : Return True
  End Function

  ''' <summary>Volume price trend: volume * percent change of the close, summed over nPeriods.</summary>
  Public Function indVolumePriceTrend(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afClose, afVolume) Then Return False
    ' Each bar's volume times its return starts at nStart + 1 and is summed over nPeriods, first
    ' at nStart + nPeriods. A previous close of 0 makes that bar 0.
    afOutput = OverWindows(ForBars(afClose.Length, nStart + 1, nEnd, Function(i) afVolume(i) * SafeDivide(afClose(i) - afClose(i - 1), afClose(i - 1))), nStart + 1, nEnd, nPeriods, AddressOf SumOf) : Return True
  End Function

  ''' <summary>Volume accumulation: volume * (close - open) / (high - low); nType 0 sums it over nPeriods, any other keeps a running total.</summary>
  Public Function indVolAccumulation(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer, ByVal nType As Integer, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods}, afOpen, afHigh, afLow, afClose, afVolume) Then Return False
    ' This starts at nStart. A bar with no range contributes 0.
    Dim afVA() As Single = ForBars(afOpen.Length, nStart, nEnd, Function(i) afVolume(i) * SafeDivide(afClose(i) - afOpen(i), afHigh(i) - afLow(i)))
    ' nType 0 gives window sums, first at nStart + nPeriods - 1. Any other nType gives a running
    ' total from nStart, and nPeriods then only has to pass the check.
    afOutput = If(nType = 0, OverWindows(afVA, nStart, nEnd, nPeriods, AddressOf SumOf), RunningTotal(afVA, nStart, nEnd)) : Return True
  End Function

  ''' <summary>Klinger: 34-bar less 55-bar EMA of the volume force, and the oscillator's nPeriods EMA as trigger.</summary>
  Public Function indKlingerOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByRef afOscillator() As Single, ByRef afTrigger() As Single) As Boolean
    Dim nLast As Integer
    ' nPeriods sets only the trigger; the 34 and 55 bar averages are fixed.
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {nPeriods}, afHigh, afLow, afClose, afVolume) Then Return False
    ' afVF holds the volume force, 0 before nStart + 1. nTrendP starts at 0, so the first bar
    ' counts as a change of trend.
    Dim afVF(afHigh.Length - 1) As Single, nTrend As Integer, nTrendP As Integer, dTrendRangeSum As Double
    For i As Integer = nStart + 1 To nLast
      ' The trend is +1 when high + low + close rises, and -1 otherwise, an unchanged sum
      ' included.
      nTrend = If(afHigh(i) + afLow(i) + afClose(i) > afHigh(i - 1) + afLow(i - 1) + afClose(i - 1), 1, -1)
      ' While the trend holds, the cumulative range grows by each bar's range. On a change it
      ' restarts from the previous bar's range plus this one.
      dTrendRangeSum = If(nTrend = nTrendP, dTrendRangeSum, afHigh(i - 1) - afLow(i - 1)) + afHigh(i) - afLow(i) : nTrendP = nTrend
      ' A range of 2 against a cumulative range of 8 gives |0.5 - 1| = 0.5, times volume, trend
      ' and 100.
      afVF(i) = afVolume(i) * Abs(2 * SafeDivide(afHigh(i) - afLow(i), dTrendRangeSum) - 1) * nTrend * 100
    Next
    ' Both EMAs are seeded at nStart + 1, the first bar with a force.
    afOscillator = Diff(Ema(afVF, nStart + 1, nLast, 34), Ema(afVF, nStart + 1, nLast, 55), nStart + 1, nLast)
    ' The trigger EMA is seeded on the same bar.
    afTrigger = Ema(afOscillator, nStart + 1, nLast, nPeriods) : Return True
  End Function

  ''' <summary>Counts over nPeriods bars the gaps (open against the close before) wider than fValue in enuUnits (ATR over nATRPeriods, percent, points); bUp counts up gaps, bDn down gaps.</summary>
  Public Function indGapCounter(ByVal nStart As Integer, ByVal nCount As Integer, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer, ByVal bUp As Boolean, ByVal bDn As Boolean, ByRef afOutput() As Single) As Boolean
    Dim nEnd As Integer
    If InvalidArguments(nStart, nCount, nEnd, {nPeriods, nATRPeriods}, afOpen, afHigh, afLow, afClose) Then Return False
    ' With ATR units the first bar is where the previous bar's ATR exists, nStart + nATRPeriods.
    ' With other units it is nStart + 1, where a close before exists.
    Dim afATR() As Single = WilderSmooth(TrueRange(afHigh, afLow, afClose, nStart, nEnd), nStart, nEnd, nATRPeriods), n0 As Integer = nStart + If(enuUnits = enuPriceUnit.enuPriceUnitATR, nATRPeriods, 1)
    ' The enum value + 1 picks, in order: a threshold of 0, fValue ATRs of the bar before, fValue
    ' percent of the close before, or fValue points. For example, 2 percent of a close of 50 is 1.
    Dim GapThreshold As Func(Of Integer, Double) = Function(i) Choose(enuUnits + 1, 0, fValue * afATR(i - 1), fValue / 100 * afClose(i - 1), fValue)
    ' A gap counts only when strictly wider than the threshold. bUp and bDn can both be on, so up
    ' and down gaps are then counted together.
    Dim afGap() As Single = ForBars(afOpen.Length, n0, nEnd, Function(i) If((bUp AndAlso afOpen(i) - afClose(i - 1) > GapThreshold(i)) OrElse (bDn AndAlso afClose(i - 1) - afOpen(i) > GapThreshold(i)), 1, 0))
    ' Each output counts the flagged gaps in the nPeriods bars ending there, first at n0 +
    ' nPeriods - 1.
    afOutput = OverWindows(afGap, n0, nEnd, nPeriods, AddressOf SumOf) : Return True
  End Function

#End Region

#Region "Math on each element"

  Public Function indAbsoluteValue(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' Apply checks the range and maps each bar through the function in Double, storing the result
    ' back as Single.
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Abs)
  End Function
  Public Function indACoSine(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' Math.Acos gives NaN for inputs outside -1 to 1, and that NaN is stored as it is.
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Acos)
  End Function
  Public Function indASine(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Asin)
  End Function
  Public Function indATan(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Atan)
  End Function
  Public Function indCoSine(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Cos)
  End Function
  Public Function indCoSineH(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Cosh)
  End Function
  Public Function indSine(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Sin)
  End Function
  Public Function indSineH(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Sinh)
  End Function
  Public Function indTan(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Tan)
  End Function
  Public Function indTanH(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Tanh)
  End Function
  Public Function indExponential(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Exp)
  End Function
  ''' <summary>Natural logarithm.</summary>
  Public Function indLog(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' Math.Log of 0 gives negative infinity and of a negative value NaN, and both are stored as
    ' they are.
    Return Apply(nStart, nEnd, afInput, afOutput, Function(d) Math.Log(d))
  End Function
  Public Function indLog10(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Log10)
  End Function
  Public Function indSquareRoot(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' Negative inputs give NaN.
    Return Apply(nStart, nEnd, afInput, afOutput, AddressOf Sqrt)
  End Function
  ''' <summary>Rounded to the nearest whole number, halves away from zero.</summary>
  Public Function indRoundTheArray(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' 2.5 becomes 3 and -2.5 becomes -3, where the default banker's rounding would give 2 and -2.
    Return Apply(nStart, nEnd, afInput, afOutput, Function(d) Round(d, MidpointRounding.AwayFromZero))
  End Function
  ''' <summary>The part after the decimal point, with the value's sign.</summary>
  Public Function indFracPortion(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' -2.75 gives -0.75 and 2.75 gives 0.75.
    Return Apply(nStart, nEnd, afInput, afOutput, Function(d) d - Truncate(d))
  End Function
  Public Function indRaiseToPower(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal dExponent As Double, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    ' Math.Pow with a fractional exponent gives NaN for negative inputs.
    Return Apply(nStart, nEnd, afInput, afOutput, Function(d) Pow(d, dExponent))
  End Function
  Public Function indATan2(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput1() As Single, ByVal afInput2() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {}, afInput1, afInput2) Then Return False
    ' The first series is the y and the second the x, and the angle is in radians between -pi and
    ' pi.
    afOutput = ForBars(afInput1.Length, nStart, nLast, Function(i) Atan2(afInput1(i), afInput2(i))) : Return True
  End Function
  Public Function indCumulativeSum(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {}, afInput) Then Return False
    ' The running total starts at nStart, and bars before it stay 0.
    afOutput = RunningTotal(afInput, nStart, nLast) : Return True
  End Function
  ''' <summary>The whole-number part (toward zero).</summary>
  Public Function indInteger(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef anOutput() As Integer) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {}, afInput) Then Return False
    anOutput = New Integer(afInput.Length - 1) {}
    ' -2.7 becomes -2. A value beyond the Integer range makes CInt raise an OverflowException.
    For i As Integer = nStart To nLast : anOutput(i) = CInt(Truncate(afInput(i))) : Next
    Return True
  End Function

#End Region

#Region "Market breadth"

  ''' <summary>
  ''' A market breadth indicator of an exchange, on oDP's bars: lOffset is the first bar the breadth
  ''' data covers and lNumRec the number of bars from there. Advance/decline line, trader index
  ''' (arms), McClellan oscillator (19 less 39-bar EMA of advances - declines) and summation index,
  ''' new-high/new-low ratios and put/call ratios are worked out from the exchange's raw breadth
  ''' series (BreadthData); the percent above averages, bullish percent and VIX are read as they are.
  ''' </summary>
  Public Function indMarketBreadth(ByVal nIndicator As enuMarketBreadthIndicator, ByVal nExchange As enuMarketBreadthExchange, ByVal oDP As CNSDPBase, ByRef afIndicator() As Single, ByRef lOffset As Integer, ByRef lNumRec As Integer) As Boolean
    ' Choose picks one entry per indicator, in enum order, with nIndicator + 1. Split turns the
    ' entry into the names of the raw series it needs.
    Dim asSeries() As String = Split(Choose(nIndicator + 1, "ADV,DEC", "ABOVE50", "ABOVE150", "ABOVE200", "NEWHIGH2W,NEWLOW2W", "NEWHIGH4W,NEWLOW4W", _
      "ADV,DEC,ADVVOL,DECVOL", "BPI", "ADV,DEC", "ADV,DEC", "PUTEQUITY,CALLEQUITY", "PUTINDEX,CALLINDEX", "PUTTOTAL,CALLTOTAL", "VIX"), ",")
    ' n0 and n are overwritten by each series in turn.
    Dim aafSeries(asSeries.Length - 1)() As Single, n0 As Integer, n As Integer
    For j As Integer = 0 To asSeries.Length - 1
      aafSeries(j) = BreadthData(nExchange, asSeries(j), oDP, n0, n)
      ' A missing series, or one whose reported span runs past its own array, fails the whole
      ' call. The span reported by the last series is the one kept.
      If aafSeries(j) Is Nothing OrElse n0 < 0 OrElse n0 + n > aafSeries(j).Length Then Return False
    Next
    ' afResult starts as the first series, so the indicators read as they are (percent above
    ' averages, bullish percent, VIX) return it unchanged.
    Dim nEnd As Integer = n0 + n - 1, afResult() As Single = aafSeries(0)
    Select Case nIndicator
      Case enuMarketBreadthIndicator.conmkAdvanceDecline
        ' 1200 advances and 800 declines add 400 to the line, counted from n0.
        afResult = RunningTotal(Diff(aafSeries(0), aafSeries(1), n0, nEnd), n0, nEnd)
      Case enuMarketBreadthIndicator.conmkHighLowRatio2Week, enuMarketBreadthIndicator.conmkHighLowRatio4Week, _
           enuMarketBreadthIndicator.conmkPutCallRatioEquities, enuMarketBreadthIndicator.conmkPutCallRatioIndexes, enuMarketBreadthIndicator.conmkPutCallRatioTotal
        ' The first series is divided by the second, for example 300 new highs over 100 new lows
        ' giving 3. A zero second series gives 0.
        afResult = ForBars(afResult.Length, n0, nEnd, Function(i) SafeDivide(aafSeries(0)(i), aafSeries(1)(i)))
      Case enuMarketBreadthIndicator.conmkTraderIndex
        ' Advances over declines, divided by advancing over declining volume: 1.5 over 1.2 gives
        ' 1.25.
        afResult = ForBars(afResult.Length, n0, nEnd, Function(i) SafeDivide(SafeDivide(aafSeries(0)(i), aafSeries(1)(i)), SafeDivide(aafSeries(2)(i), aafSeries(3)(i))))
      Case enuMarketBreadthIndicator.conmkMcClellanOscillator, enuMarketBreadthIndicator.conmkMcClellanSummationIndex
        Dim afNet() As Single = Diff(aafSeries(0), aafSeries(1), n0, nEnd)
        ' Both EMAs of net advances are seeded at n0.
        afResult = Diff(Ema(afNet, n0, nEnd, 19), Ema(afNet, n0, nEnd, 39), n0, nEnd)
        ' The summation index is the running total of the oscillator from n0.
        If nIndicator = enuMarketBreadthIndicator.conmkMcClellanSummationIndex Then afResult = RunningTotal(afResult, n0, nEnd)
    End Select
    ' The outputs are assigned only on success, so a failed call leaves the caller's values as
    ' they were.
    afIndicator = afResult : lOffset = n0 : lNumRec = n : Return True
  End Function

  ''' <summary>
  ''' The exchange's raw breadth series sSeries (ADV, DEC, ADVVOL, DECVOL, NEWHIGH2W, ..., VIX) on
  ''' oDP's bars, with the first bar it covers and the number of bars; Nothing where there is none.
  ''' No breadth data source is part of this library: a library that has one overrides this.
  ''' </summary>
  Protected Overridable Function BreadthData(ByVal nExchange As enuMarketBreadthExchange, ByVal sSeries As String, ByVal oDP As CNSDPBase, ByRef lOffset As Integer, ByRef lNumRec As Integer) As Single()
    ' This returns Nothing, so indMarketBreadth returns False for every indicator unless a derived
    ' class overrides this function.
    Return Nothing
  End Function

#End Region

#Region "Shared helpers"

  ''' <summary>True (the call fails) when the range nStart..nStart + nCount - 1 is past any series, a series is missing or a period is below 1; sets nEnd to the range's last bar.</summary>
  Private Shared Function InvalidArguments(ByVal nStart As Integer, ByVal nCount As Integer, ByRef nEnd As Integer, ByVal anPeriods() As Integer, ByVal ParamArray aafSeries()() As Single) As Boolean
    Dim nLast As Integer = nStart + nCount - 1
    nEnd = nLast
    ' nCount 0 gives a last bar one before nStart. That still passes, and every output comes back
    ' all 0. An empty period array checks no periods. Each series must reach the last bar.
    Return nStart < 0 OrElse nCount < 0 OrElse anPeriods.Any(Function(n) n < 1) OrElse aafSeries.Any(Function(af) af Is Nothing OrElse af.Length <= nLast)
  End Function

  ''' <summary>Each element from the start to the end through a math function.</summary>
  Private Shared Function Apply(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal afInput() As Single, ByRef afOutput() As Single, ByVal f As Func(Of Double, Double)) As Boolean
    Dim nLast As Integer
    If InvalidArguments(nStart, nEnd - nStart + 1, nLast, {}, afInput) Then Return False
    ' f gets each value widened to Double, and ForBars narrows the result back with CSng.
    afOutput = ForBars(afInput.Length, nStart, nLast, Function(i) f(afInput(i))) : Return True
  End Function

  ''' <summary>An array of n values, f(i) for the bars s to e and 0 elsewhere.</summary>
  Private Shared Function ForBars(ByVal n As Integer, ByVal s As Integer, ByVal e As Integer, ByVal f As Func(Of Integer, Double)) As Single()
    Dim a(n - 1) As Single
    ' Max(s, 0) guards against a start before the array, and the checks before each call keep e
    ' inside it. Every call returns a new array, so results never share storage.
    For i As Integer = Max(s, 0) To e : a(i) = CSng(f(i)) : Next
    Return a
  End Function

  ''' <summary>f over each window of n bars ending at s + n - 1 to e.</summary>
  Private Shared Function OverWindows(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer, ByVal n As Integer, ByVal f As Func(Of Single(), Integer, Integer, Double)) As Single()
    ' The window for bar i runs from i - n + 1 to i: with s 0 and n 5, the first value is at bar
    ' 4.
    Return ForBars(af.Length, s + n - 1, e, Function(i) f(af, i - n + 1, i))
  End Function

  Private Shared Function Sma(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer, ByVal n As Integer) As Single()
    ' Mean is the window's plain average.
    Return OverWindows(af, s, e, n, AddressOf Mean)
  End Function

  Private Shared Function Ema(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer, ByVal n As Integer) As Single()
    ' The seed af(s) is read only when the range is not empty, so an empty range never reads past
    ' the array. The first loop pass leaves the seed unchanged, so a(s) = af(s).
    Dim a(af.Length - 1) As Single, d As Double = If(s <= e, af(s), 0)
    ' The factor is 2 / (n + 1): n 9 gives 0.2, so a seed of 10 followed by 15 gives 11.
    For i As Integer = s To e : d += 2 / (n + 1) * (af(i) - d) : a(i) = CSng(d) : Next
    Return a
  End Function

  ''' <summary>Wilder's smoothing: the simple average of the first n bars, then (prior * (n - 1) + value) / n.</summary>
  Private Shared Function WilderSmooth(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer, ByVal n As Integer) As Single()
    Dim a(af.Length - 1) As Single, d As Double
    For i As Integer = s + n - 1 To e
      ' With n 3 and values 3, 6, 9, 12, the first output is at the third bar and is their mean,
      ' 6. The next is (6 * 2 + 12) / 3 = 8.
      d = If(i = s + n - 1, Mean(af, s, i), (d * (n - 1) + af(i)) / n) : a(i) = CSng(d)
    Next
    Return a
  End Function

  Private Shared Function RunningTotal(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer) As Single()
    Dim a(af.Length - 1) As Single, d As Double
    ' The sum accumulates from s in Double, and bars before s stay 0.
    For i As Integer = s To e : d += af(i) : a(i) = CSng(d) : Next
    Return a
  End Function

  Private Shared Function Diff(ByVal af1() As Single, ByVal af2() As Single, ByVal s As Integer, ByVal e As Integer) As Single()
    ' Only bars s to e are differenced, and the rest stay 0.
    Return ForBars(af1.Length, s, e, Function(i) af1(i) - af2(i))
  End Function

  ''' <summary>Moves a series n bars forward (backward when negative), keeping only bars s..e of the source.</summary>
  Private Shared Function Shift(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer, ByVal n As Integer) As Single()
    ' With s 10, e 20 and n 3, bars 13 to 20 get source bars 10 to 17, and source bars 18 to 20
    ' fall off. With n -3, bars 10 to 17 get source bars 13 to 20.
    Return ForBars(af.Length, Max(s + n, s), Min(e + n, e), Function(i) If(i - n >= s AndAlso i - n <= e, af(i - n), 0))
  End Function

  ''' <summary>True range; the first bar's is High - Low.</summary>
  Private Shared Function TrueRange(ByVal afH() As Single, ByVal afL() As Single, ByVal afC() As Single, ByVal s As Integer, ByVal e As Integer) As Single()
    ' Later bars stretch the range to the previous close: high 12, low 10 and a previous close of
    ' 9 give 3.
    Return ForBars(afH.Length, s, e, Function(i) If(i = s, afH(i) - afL(i), Max(afH(i), afC(i - 1)) - Min(afL(i), afC(i - 1))))
  End Function

  ''' <summary>Bar-to-bar returns from s + 1.</summary>
  Private Shared Function BarReturns(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer) As Single()
    ' A previous value of 0 gives a return of 0.
    Return ForBars(af.Length, s + 1, e, Function(i) SafeDivide(af(i) - af(i - 1), af(i - 1)))
  End Function

  ''' <summary>Money flow volume: volume * ((C - L) - (H - C)) / (H - L).</summary>
  Private Shared Function MoneyFlowVolume(ByVal afH() As Single, ByVal afL() As Single, ByVal afC() As Single, ByVal afV() As Single, ByVal s As Integer, ByVal e As Integer) As Single()
    ' High 12, low 8, close 11 and volume 1000 give (3 - 1) / 4 * 1000 = 500.
    Return ForBars(afH.Length, s, e, Function(i) afV(i) * SafeDivide((afC(i) - afL(i)) - (afH(i) - afC(i)), afH(i) - afL(i)))
  End Function

  ''' <summary>Volume index from 1000 that follows the close on bars whose volume moved in direction nDir.</summary>
  Private Shared Function VolIndex(ByVal afC() As Single, ByVal afV() As Single, ByVal s As Integer, ByVal e As Integer, ByVal nDir As Integer) As Single()
    Dim a(afC.Length - 1) As Single, d As Double = 1000
    For i As Integer = s To e
      ' The first bar never moves. A matching volume move multiplies the index by 1 + the close's
      ' return: 1000 with the close going from 100 to 102 gives 1020. Unchanged volume moves
      ' neither index.
      If i > s AndAlso Sign(afV(i) - afV(i - 1)) = nDir Then d *= 1 + SafeDivide(afC(i) - afC(i - 1), afC(i - 1))
      a(i) = CSng(d)
    Next
    Return a
  End Function

  ''' <summary>Relative volatility index: nStdDev standard deviation on up and down bars, Wilder-smoothed over n, as 100 * up / (up + down).</summary>
  Private Shared Function RelVolatilityIndex(ByVal af() As Single, ByVal s As Integer, ByVal e As Integer, ByVal n As Integer, ByVal nStdDev As Integer) As Single()
    ' n0 is the first bar where the deviation exists and a bar before is in range. Max with 1
    ' keeps i - 1 at or after s when nStdDev is 1.
    Dim afSD() As Single = OverWindows(af, s, e, nStdDev, AddressOf SDev), n0 As Integer = s + Max(nStdDev - 1, 1)
    ' Up bars carry their deviation into the up series, and other bars contribute 0.
    Dim afU() As Single = WilderSmooth(ForBars(af.Length, n0, e, Function(i) If(af(i) > af(i - 1), afSD(i), 0)), n0, e, n)
    ' Down bars carry their deviation into the down series. An unchanged bar adds to neither.
    Dim afD() As Single = WilderSmooth(ForBars(af.Length, n0, e, Function(i) If(af(i) < af(i - 1), afSD(i), 0)), n0, e, n)
    ' The first value is at n0 + n - 1. Up 3 against down 1 gives 75, and both 0 give 0.
    Return ForBars(af.Length, n0 + n - 1, e, Function(i) 100 * SafeDivide(afU(i), afU(i) + afD(i)))
  End Function

  ''' <summary>a / b, 0 where b is 0.</summary>
  Private Shared Function SafeDivide(ByVal a As Double, ByVal b As Double) As Double
    ' Every division by a possibly zero amount goes through here, so a result of 0 can mean either
    ' a true 0 or a zero divisor.
    Return If(b = 0, 0, a / b)
  End Function

  Private Shared Function Mean(ByVal af() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    ' The window is i0 to i1 inclusive, so it holds i1 - i0 + 1 bars.
    Return SumOf(af, i0, i1) / (i1 - i0 + 1)
  End Function
  Private Shared Function SumOf(ByVal af() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    Dim d As Double
    For i As Integer = i0 To i1 : d += af(i) : Next
    Return d
  End Function
  Private Shared Function HighestOf(ByVal af() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    ' The seed is the first element rather than 0, so all-negative windows give their true highest
    ' value.
    Dim d As Double = af(i0)
    For i As Integer = i0 To i1 : d = Max(d, af(i)) : Next
    Return d
  End Function
  Private Shared Function LowestOf(ByVal af() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    ' The seed is the first element, so all-positive windows give their true lowest value.
    Dim d As Double = af(i0)
    For i As Integer = i0 To i1 : d = Min(d, af(i)) : Next
    Return d
  End Function
  ''' <summary>Population covariance of two series over i0..i1.</summary>
  Private Shared Function Covariance(ByVal af1() As Single, ByVal af2() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    ' The covariance divides by the count, not count - 1. With the same series passed twice it is
    ' the variance, which is what SDev and Corr rely on.
    Dim d As Double, m1 As Double = Mean(af1, i0, i1), m2 As Double = Mean(af2, i0, i1)
    For i As Integer = i0 To i1 : d += (af1(i) - m1) * (af2(i) - m2) : Next
    Return d / (i1 - i0 + 1)
  End Function
  Private Shared Function SDev(ByVal af() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    Return Sqrt(Covariance(af, af, i0, i1))
  End Function
  Private Shared Function Corr(ByVal af1() As Single, ByVal af2() As Single, ByVal i0 As Integer, ByVal i1 As Integer) As Double
    ' Either series flat across the window gives 0 rather than NaN.
    Return SafeDivide(Covariance(af1, af2, i0, i1), Sqrt(Covariance(af1, af1, i0, i1) * Covariance(af2, af2, i0, i1)))
  End Function

  ''' <summary>Least-squares line over i0..i1: nPart 0 its value at i1, 1 the slope, 2 its value at i0, 3 its value at i1 + 1, 4 the standard error.</summary>
  Private Shared Function LinearRegression(ByVal af() As Single, ByVal i0 As Integer, ByVal i1 As Integer, ByVal nPart As Integer) As Double
    ' x runs from 0 at i0 to n - 1 at i1 and is centred on its mean, (n - 1) / 2.
    Dim n As Integer = i1 - i0 + 1, dXm As Double = (n - 1) / 2, dYm As Double = Mean(af, i0, i1), dSxy As Double, dSxx As Double, dSS As Double
    For i As Integer = i0 To i1 : dSxy += (i - i0 - dXm) * (af(i) - dYm) : dSxx += (i - i0 - dXm) ^ 2 : Next
    ' dA is the fitted value at x 0, the window's first bar. A one-bar window has dSxx 0, so the
    ' slope is 0 and the line is the mean.
    Dim dB As Double = SafeDivide(dSxy, dSxx), dA As Double = dYm - dB * dXm
    ' dSS is the sum of the squared residuals, the distances of the values from the fitted line.
    For i As Integer = i0 To i1 : dSS += (af(i) - dA - dB * (i - i0)) ^ 2 : Next
    ' Choose evaluates all five alternatives and returns the one nPart selects. For 2, 4, 6: end
    ' point 6, slope 2, start 2, forecast 8, standard error 0.
    Return Choose(nPart + 1, dA + dB * (n - 1), dB, dA, dA + dB * n, If(n > 2, Sqrt(dSS / (n - 2)), 0))
  End Function

#End Region

End Class
