Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Zigzag pivots. A high becomes a pivot high once a later low lies the threshold below it (and
''' a low a pivot low once a later high lies the threshold above it); highs and lows alternate.
''' Parameter 0: threshold in percent of the extreme's price; 0 (the default) takes a multiple of
''' the 14-bar ATR by term: short 1, medium 2, long 3. Arrays (Integer, per bar, -1 for none):
''' 0 "PivotHigh" and 1 "PivotLow", the record of the last pivot high and low known at that bar,
''' so each bar's values use no later bar.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_DPZigZagsClassId, CCalc_DPZigZagsInterfaceId)> _
Public Class CCalc_DPZigZags
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("ZigZags", New Single() {0}, New String() {"PivotHigh", "PivotLow"}, New String() {"I", "I"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim afHigh() As Single = oDP.ArrHigh()
    Dim afLow() As Single = oDP.ArrLow()
    Dim afATR() As Single
    Dim fPercent As Single = mafParamValue(0)
    Dim fMult As Single = Math.Max(1, CInt(mnTerm) + 1)
    Dim lRec, lBack As Integer
    Dim lHi, lLo, lPivotHi, lPivotLo As Integer
    Dim nDir As Integer

    SizeArrays(lNumRec, 0)
    If lNumRec = 0 Then Exit Sub
    If fPercent <= 0 Then afATR = AverageTrueRange(afHigh, afLow, oDP.ArrClose(), lNumRec, 14)
    lPivotHi = -1 : lPivotLo = -1

    ' nDir: 1 on an up leg (tracking the highest high lHi), -1 on a down leg (lowest low lLo), 0
    ' before the first pivot (tracking both).
    For lRec = 0 To lNumRec - 1
      If nDir >= 0 AndAlso afHigh(lRec) >= afHigh(lHi) Then lHi = lRec
      If nDir <= 0 AndAlso afLow(lRec) <= afLow(lLo) Then lLo = lRec
      If nDir >= 0 AndAlso lHi < lRec AndAlso afLow(lRec) <= afHigh(lHi) - Threshold(afHigh(lHi), afATR, lRec, fPercent, fMult) Then
        lPivotHi = lHi
        nDir = -1
        lLo = lRec
        For lBack = lHi + 1 To lRec
          If afLow(lBack) <= afLow(lLo) Then lLo = lBack
        Next
      ElseIf nDir <= 0 AndAlso lLo < lRec AndAlso afHigh(lRec) >= afLow(lLo) + Threshold(afLow(lLo), afATR, lRec, fPercent, fMult) Then
        lPivotLo = lLo
        nDir = 1
        lHi = lRec
        For lBack = lLo + 1 To lRec
          If afHigh(lBack) >= afHigh(lHi) Then lHi = lBack
        Next
      End If
      manArray(0)(lRec) = lPivotHi
      manArray(1)(lRec) = lPivotLo
    Next
  End Sub

  Private Shared Function Threshold(ByVal fPrice As Single, ByVal afATR() As Single, ByVal lRec As Integer, ByVal fPercent As Single, ByVal fMult As Single) As Single
    If fPercent > 0 Then Return Math.Abs(fPrice) * fPercent / 100
    Return fMult * afATR(lRec)
  End Function

End Class
