Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Median price of each bar. No parameters. Array 0 "Median": (high + low) / 2.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_DPMedianClassId, CCalc_DPMedianInterfaceId)> _
Public Class CCalc_DPMedian
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("Median", New Single() {}, New String() {"Median"}, New String() {"S"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim afHigh() As Single = oDP.ArrHigh()
    Dim afLow() As Single = oDP.ArrLow()
    Dim lRec As Integer

    ' The loop starts at the record SizeArrays returns for lStartRec, so only bars from there on
    ' are written; e.g. high 12, low 8 gives 10.
    For lRec = SizeArrays(lNumRec, lStartRec) To lNumRec - 1
      mafArray(0)(lRec) = (afHigh(lRec) + afLow(lRec)) / 2
    Next
  End Sub

End Class
