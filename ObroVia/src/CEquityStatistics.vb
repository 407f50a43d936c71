Option Strict Off
Option Explicit On

''' <summary>
''' The performance of a run of trades on a fully invested account: its return, hit rate, average
''' gain, drawdown and the average win and loss in price points. Gains and rates are fractions
''' (0.05 is 5%); dblNetProfit is the return in percent.
''' </summary>
Public Class CEquityStatistics

    Public nNumberOfTrades As Integer
    Public dblHR As Double
    Public fAvgGainPercent As Single
    Public fGainStandardDeviation As Single
    Public fROI As Single
    Public dblNetProfit As Double
    Public fMaxDrawDownPercent As Single
    Public fReturnDrawDownRatio As Single
    Public dblAvgWinDollar As Double
    Public dblAveLossDollar As Double

    ''' <summary>
    ''' Works the figures out from each trade's entry and exit price and side: the account grows by
    ''' each trade's gain in turn, and the drawdown is its largest fall from a peak.
    ''' </summary>
    Public Sub Calculate(ByVal afEntry() As Single, ByVal afExit() As Single, ByVal abLong() As Boolean)
        Dim adblGain(afEntry.Length - 1) As Double
        Dim dblEquity As Double = 1
        Dim dblPeak As Double = 1
        Dim dblDrawDown As Double
        Dim dblWin As Double, nWins As Integer
        Dim dblLoss As Double, nLosses As Integer

        For i As Integer = 0 To afEntry.Length - 1
            Dim dblPoints As Double = If(abLong(i), afExit(i) - afEntry(i), afEntry(i) - afExit(i))
            adblGain(i) = If(afEntry(i) <> 0, dblPoints / afEntry(i), 0)
            If dblPoints > 0 Then
                dblWin += dblPoints
                nWins += 1
            ElseIf dblPoints < 0 Then
                dblLoss -= dblPoints
                nLosses += 1
            End If
            dblEquity *= 1 + adblGain(i)
            dblPeak = Math.Max(dblPeak, dblEquity)
            dblDrawDown = Math.Max(dblDrawDown, (dblPeak - dblEquity) / dblPeak)
        Next

        nNumberOfTrades = afEntry.Length
        dblHR = If(nNumberOfTrades > 0, nWins / nNumberOfTrades, 0)
        fAvgGainPercent = CSng(If(nNumberOfTrades > 0, adblGain.Average(), 0))
        fGainStandardDeviation = CSng(If(nNumberOfTrades > 1, Math.Sqrt(adblGain.Sum(Function(g) (g - fAvgGainPercent) ^ 2) / (nNumberOfTrades - 1)), 0))
        fROI = CSng(dblEquity - 1)
        dblNetProfit = (dblEquity - 1) * 100
        fMaxDrawDownPercent = CSng(dblDrawDown)
        fReturnDrawDownRatio = If(dblDrawDown > 0, CSng(fROI / dblDrawDown), 0)
        dblAvgWinDollar = If(nWins > 0, dblWin / nWins, 0)
        dblAveLossDollar = If(nLosses > 0, dblLoss / nLosses, 0)
    End Sub

End Class
