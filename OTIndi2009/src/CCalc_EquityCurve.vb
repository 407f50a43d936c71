Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Equity curve of holding one unit of the series from its first bar, valued through the series'
''' profit data: start equity + (close - first close) * PriceFactor * ExchangeRate (each taken as 1
''' when the series has no profit data or the value is not positive). Parameter 0: start equity
''' (default 0). Array 0 "Equity" (Single, per bar).
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_EquityCurveClassId, CCalc_EquityCurveInterfaceId)> _
Public Class CCalc_EquityCurve
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("EquityCurve", New Single() {0}, New String() {"Equity"}, New String() {"S"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim afClose() As Single = oDP.ArrClose()
    Dim oProfit As IProfitData = oDP.ProfitData
    Dim dValue As Double = 1
    Dim lRec As Integer

    If oProfit IsNot Nothing Then
      If oProfit.PriceFactor > 0 Then dValue = oProfit.PriceFactor
      If oProfit.ExchangeRate > 0 Then dValue = dValue * oProfit.ExchangeRate
    End If
    For lRec = SizeArrays(lNumRec, lStartRec) To lNumRec - 1
      mafArray(0)(lRec) = CSng(mafParamValue(0) + (afClose(lRec) - afClose(0)) * dValue)
    Next
  End Sub

End Class
