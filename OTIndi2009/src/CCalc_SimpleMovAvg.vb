Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Simple moving average of the close. Parameter 0: periods (default 10). Array 0 "SMA": the mean
''' of the last periods closes, 0 until there are that many bars.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_SimpleMovAvgClassId, CCalc_SimpleMovAvgInterfaceId)> _
Public Class CCalc_SimpleMovAvg
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("SimpleMovAvg", New Single() {10}, New String() {"SMA"}, New String() {"S"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim nPeriods As Integer = Math.Max(1, CInt(mafParamValue(0)))
    Dim afClose() As Single = oDP.ArrClose()
    Dim lRec, lBack As Integer
    Dim dSum As Double

    For lRec = SizeArrays(lNumRec, lStartRec) To lNumRec - 1
      mafArray(0)(lRec) = 0
      If lRec >= nPeriods - 1 Then
        dSum = 0
        For lBack = lRec - nPeriods + 1 To lRec
          dSum += afClose(lBack)
        Next
        mafArray(0)(lRec) = CSng(dSum / nPeriods)
      End If
    Next
  End Sub

End Class
