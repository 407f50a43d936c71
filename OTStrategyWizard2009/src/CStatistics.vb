Imports ObroVia

''' <summary>
''' The results of one set of parameter values: the back-test (BT) and forward-test (FT) statistics,
''' how far the forward test strays from the back test for each measure (in percent of the back
''' test's figure; negative when the forward test does worse), and the fitness the optimizer gives.
''' </summary>
Public Class CStatistics

    Public moBTEquityStatistics As New CEquityStatistics
    Public moFTEquityStatistics As New CEquityStatistics

    Public mfFitness As Single
    Public mfDeviation As Single
    Public mfDeviationROIWDD As Single
    Public mfDeviationROI As Single
    Public mfDeviationPPT As Single
    Public mfDeviationHR As Single
    Public mfDeviationAvgWin As Single
    Public mfDeviationAvgWinAvgLoss As Single

    ''' <summary>
    ''' Sets the deviations from the two statistics.
    ''' </summary>
    Public Sub CalculateDeviations()
        With moBTEquityStatistics
            mfDeviationROIWDD = Deviation(.fReturnDrawDownRatio, moFTEquityStatistics.fReturnDrawDownRatio)
            mfDeviationROI = Deviation(.fROI, moFTEquityStatistics.fROI)
            mfDeviationPPT = Deviation(.fAvgGainPercent, moFTEquityStatistics.fAvgGainPercent)
            mfDeviationHR = Deviation(.dblHR, moFTEquityStatistics.dblHR)
            mfDeviationAvgWin = Deviation(.dblAvgWinDollar, moFTEquityStatistics.dblAvgWinDollar)
            mfDeviationAvgWinAvgLoss = Deviation(WinLoss(moBTEquityStatistics), WinLoss(moFTEquityStatistics))
        End With
    End Sub

    Private Shared Function WinLoss(ByVal oStats As CEquityStatistics) As Double
        Return If(oStats.dblAveLossDollar <> 0, oStats.dblAvgWinDollar / oStats.dblAveLossDollar, 0)
    End Function

    ''' <summary>
    ''' (FT - BT) in percent of BT: BT 10 and FT 8 give -20. A BT of 0 gives 0.
    ''' </summary>
    Private Shared Function Deviation(ByVal dblBT As Double, ByVal dblFT As Double) As Single
        If dblBT = 0 Then Return 0
        Return CSng((dblFT - dblBT) / Math.Abs(dblBT) * 100)
    End Function

End Class
