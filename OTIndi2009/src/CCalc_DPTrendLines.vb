Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Trend lines through successive zigzag pivots of the same term (CCalc_DPZigZags, default
''' threshold): the upper line through the last two pivot highs, the lower through the last two
''' pivot lows. Price on a line at record x = fIntercept + fSlope * x. Each line: nStart and nStop
''' its two pivots, nValid the bar from which it is known, nBroken the first bar from nValid on
''' whose close lies beyond it (above the upper, below the lower; -1 if none), nStopValid the last
''' bar it holds (before it breaks or the next line of its side is known). No parameters.
''' Arrays (Integer, per bar, -1 for none): 0 "UpperLine" and 1 "LowerLine", the index of the
''' last line of that side known at that bar.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_DPTrendLinesClassId, CCalc_DPTrendLinesInterfaceId)> _
Public Class CCalc_DPTrendLines
  Inherits CCalculationsBase

  Private matUpper As New List(Of tTrendLine)
  Private matLower As New List(Of tTrendLine)

  Public Sub New()
    MyBase.New("TrendLines", New Single() {}, New String() {"UpperLine", "LowerLine"}, New String() {"I", "I"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim oZigZag As New CCalc_DPZigZags
    Dim afClose() As Single = oDP.ArrClose()

    SizeArrays(lNumRec, 0)
    oZigZag.Term = mnTerm
    oZigZag.Calculate(oDP)
    matUpper = BuildLines(oZigZag.ArrayIntegerData(0), oDP.ArrHigh(), afClose, lNumRec, 1, manArray(0))
    matLower = BuildLines(oZigZag.ArrayIntegerData(1), oDP.ArrLow(), afClose, lNumRec, -1, manArray(1))
  End Sub

  ''' <summary>
  ''' nSign 1 for the upper lines (broken by a close above), -1 for the lower.
  ''' </summary>
  Private Shared Function BuildLines(ByVal anPivot() As Integer, ByVal afPrice() As Single, ByVal afClose() As Single, _
                                     ByVal lNumRec As Integer, ByVal nSign As Integer, ByVal anLine() As Integer) As List(Of tTrendLine)
    Dim atLines As New List(Of tTrendLine)
    Dim tLine As tTrendLine
    Dim lRec, lPrev, lCheck As Integer

    lPrev = -1
    For lRec = 0 To lNumRec - 1
      If anPivot(lRec) >= 0 AndAlso anPivot(lRec) <> lPrev Then
        If lPrev >= 0 Then
          If atLines.Count > 0 Then CloseLine(atLines, lRec - 1)
          tLine = EmptyTrendLine()
          tLine.nStart = lPrev
          tLine.nStop = anPivot(lRec)
          tLine.nValid = lRec
          tLine.fSlope = (afPrice(tLine.nStop) - afPrice(tLine.nStart)) / (tLine.nStop - tLine.nStart)
          tLine.fIntercept = afPrice(tLine.nStart) - tLine.fSlope * tLine.nStart
          tLine.nStopValid = lNumRec - 1
          For lCheck = lRec To lNumRec - 1
            If nSign * afClose(lCheck) > nSign * (tLine.fIntercept + tLine.fSlope * lCheck) Then
              tLine.nBroken = lCheck
              tLine.nStopValid = lCheck - 1
              Exit For
            End If
          Next
          atLines.Add(tLine)
        End If
        lPrev = anPivot(lRec)
      End If
      anLine(lRec) = atLines.Count - 1
    Next
    Return atLines
  End Function

  Private Shared Sub CloseLine(ByVal atLines As List(Of tTrendLine), ByVal lLastRec As Integer)
    Dim tLine As tTrendLine = atLines(atLines.Count - 1)
    tLine.nStopValid = Math.Min(tLine.nStopValid, lLastRec)
    atLines(atLines.Count - 1) = tLine
  End Sub

  Public Overrides Function TrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer) As tTrendLine
    Return If(bUpper, matUpper, matLower)(lTrendLineRec)
  End Function

  Public Overrides ReadOnly Property TrendLineDataByRecord(ByVal bUpper As Boolean, ByVal lRec As Integer) As tTrendLine
    Get
      Dim lLine As Integer = manArray(If(bUpper, 0, 1))(lRec)
      If lLine < 0 Then Return EmptyTrendLine()
      Return TrendLineData(bUpper, lLine)
    End Get
  End Property

  ''' <summary>
  ''' Replaces line lTrendLineRec of that side, or appends it when lTrendLineRec is the count.
  ''' </summary>
  Public Overrides Sub SetTrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer, ByRef nData As tTrendLine)
    Dim atLines As List(Of tTrendLine) = If(bUpper, matUpper, matLower)
    If lTrendLineRec = atLines.Count Then atLines.Add(nData) Else atLines(lTrendLineRec) = nData
  End Sub

  Public Overrides Function Clone() As CCalculationsBase
    Dim oCopy As CCalc_DPTrendLines = CType(MyBase.Clone(), CCalc_DPTrendLines)
    oCopy.matUpper = New List(Of tTrendLine)(matUpper)
    oCopy.matLower = New List(Of tTrendLine)(matLower)
    Return oCopy
  End Function

End Class
