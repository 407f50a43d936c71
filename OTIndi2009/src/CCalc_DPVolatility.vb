Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Volatility of the series. Parameter 0: periods (default 14). Arrays: 0 "ATR", the average true
''' range with Wilder's smoothing; 1 "StdDev", the standard deviation of the close-to-close returns
''' (fractions) over the last periods bars, 0 until there are two returns.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_DPVolatilityClassId, CCalc_DPVolatilityInterfaceId)> _
Public Class CCalc_DPVolatility
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("Volatility", New Single() {14}, New String() {"ATR", "StdDev"}, New String() {"S", "S"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim nPeriods As Integer = Math.Max(1, CInt(mafParamValue(0)))
    Dim afClose() As Single = oDP.ArrClose()
    Dim lRec, lBack, nCount As Integer
    Dim dRet, dSum, dSumSq As Double

    SizeArrays(lNumRec, 0)
    If lNumRec = 0 Then Exit Sub
    mafArray(0) = AverageTrueRange(oDP.ArrHigh(), oDP.ArrLow(), afClose, lNumRec, nPeriods)
    For lRec = 0 To lNumRec - 1
      dSum = 0 : dSumSq = 0 : nCount = 0
      For lBack = Math.Max(1, lRec - nPeriods + 1) To lRec
        If afClose(lBack - 1) <> 0 Then
          dRet = afClose(lBack) / afClose(lBack - 1) - 1
          dSum += dRet : dSumSq += dRet * dRet : nCount += 1
        End If
      Next
      mafArray(1)(lRec) = 0
      If nCount > 1 Then mafArray(1)(lRec) = CSng(Math.Sqrt(Math.Max(0, (dSumSq - dSum * dSum / nCount) / (nCount - 1))))
    Next
  End Sub

End Class
