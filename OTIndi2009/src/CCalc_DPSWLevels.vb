Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Swing levels. A short-term swing high is a bar whose high is above the highs of the bars on
''' each side; a medium-term one is a short-term swing high above the short-term swing highs on
''' each side, and a long-term one likewise one level up (lows mirror this). The term picks the
''' level (none counts as short). A swing is known once its right-hand neighbour is. No parameters.
''' Arrays (Single, per bar, 0 for none): 0 "SwingHigh" and 1 "SwingLow", the price of the last
''' swing high and low known at that bar.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_DPSWLevelsClassId, CCalc_DPSWLevelsInterfaceId)> _
Public Class CCalc_DPSWLevels
  Inherits CCalculationsBase

  Public Sub New()
    MyBase.New("SWLevels", New Single() {}, New String() {"SwingHigh", "SwingLow"}, New String() {"S", "S"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    SizeArrays(lNumRec, 0)
    FillLevels(oDP.ArrHigh(), lNumRec, 1, mafArray(0))
    FillLevels(oDP.ArrLow(), lNumRec, -1, mafArray(1))
  End Sub

  ''' <summary>
  ''' nSign 1 finds highs, -1 lows (compared as sign * price).
  ''' </summary>
  Private Sub FillLevels(ByVal afPrice() As Single, ByVal lNumRec As Integer, ByVal nSign As Integer, ByVal afLevel() As Single)
    Dim nLevels As Integer = Math.Max(0, CInt(mnTerm)) + 1
    Dim alRec As New List(Of Integer)     ' candidate bars of the current level
    Dim alKnown As New List(Of Integer)   ' the bar at which each candidate is known
    Dim alNextRec, alNextKnown As List(Of Integer)
    Dim lRec, nLevel, nIndex As Integer
    Dim fLevel As Single

    For lRec = 0 To lNumRec - 1
      alRec.Add(lRec) : alKnown.Add(lRec)
    Next
    For nLevel = 1 To nLevels
      alNextRec = New List(Of Integer) : alNextKnown = New List(Of Integer)
      For nIndex = 1 To alRec.Count - 2
        If nSign * afPrice(alRec(nIndex)) > nSign * afPrice(alRec(nIndex - 1)) AndAlso _
           nSign * afPrice(alRec(nIndex)) > nSign * afPrice(alRec(nIndex + 1)) Then
          alNextRec.Add(alRec(nIndex)) : alNextKnown.Add(alKnown(nIndex + 1))
        End If
      Next
      alRec = alNextRec : alKnown = alNextKnown
    Next

    ' The known bars rise with the swings, so one pass carries each level forward.
    nIndex = 0
    For lRec = 0 To lNumRec - 1
      Do While nIndex < alRec.Count AndAlso alKnown(nIndex) <= lRec
        fLevel = afPrice(alRec(nIndex)) : nIndex += 1
      Loop
      afLevel(lRec) = fLevel
    Next
  End Sub

End Class
