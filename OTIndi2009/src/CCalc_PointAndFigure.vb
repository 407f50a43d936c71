Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Point-and-figure columns on the high/low method. Prices sit on a grid of box size. An X column
''' rises while a high reaches a box above its top, an O column falls while a low reaches a box
''' below its bottom; a move of reversal boxes the other way starts a new column one box past the
''' old one. The first column starts when price moves one box from the first close. Parameters:
''' 0 box size (default 0: the 14-bar ATR of the last bar), 1 reversal boxes (default 3). Array 0
''' "Column" (Integer, per bar): the column the bar belongs to, -1 before the first.
''' </summary>
<Microsoft.VisualBasic.ComClass(CCalc_PointAndFigureClassId, CCalc_PointAndFigureInterfaceId)> _
Public Class CCalc_PointAndFigure
  Inherits CCalculationsBase

  ' Per column: direction (1 X, -1 O), lowest and highest box, first and last bar.
  Private mafDir, mafLow, mafHigh, mafFirst, mafLast As List(Of Single)
  Private mfBox As Single

  Public Sub New()
    MyBase.New("PointAndFigure", New Single() {0, 3}, New String() {"Column"}, New String() {"I"})
  End Sub

  Public Overrides Sub Calculate(ByVal oDP As CNSDPBase, Optional ByVal lStartRec As Integer = 0)
    Dim lNumRec As Integer = oDP.NumRec
    Dim afHigh() As Single = oDP.ArrHigh()
    Dim afLow() As Single = oDP.ArrLow()
    Dim afClose() As Single = oDP.ArrClose()
    Dim nReversal As Integer = Math.Max(1, CInt(mafParamValue(1)))
    Dim lRec, nCol As Integer
    Dim fTop, fBottom, fRef As Single

    mafDir = New List(Of Single) : mafLow = New List(Of Single) : mafHigh = New List(Of Single)
    mafFirst = New List(Of Single) : mafLast = New List(Of Single)
    SizeArrays(lNumRec, 0)
    If lNumRec = 0 Then Exit Sub
    mfBox = mafParamValue(0)
    If mfBox <= 0 Then mfBox = AverageTrueRange(afHigh, afLow, afClose, lNumRec, 14)(lNumRec - 1)
    If mfBox <= 0 Then mfBox = 1

    fRef = Snap(afClose(0), -1)
    nCol = -1
    For lRec = 0 To lNumRec - 1
      fTop = Snap(afHigh(lRec), -1)
      fBottom = Snap(afLow(lRec), 1)
      If nCol < 0 Then
        If fTop >= fRef + mfBox Then
          nCol = AddColumn(1, fRef, fTop, lRec)
        ElseIf fBottom <= fRef - mfBox Then
          nCol = AddColumn(-1, fBottom, fRef, lRec)
        End If
      ElseIf mafDir(nCol) > 0 Then
        If fTop > mafHigh(nCol) Then
          mafHigh(nCol) = fTop
        ElseIf fBottom <= mafHigh(nCol) - nReversal * mfBox Then
          nCol = AddColumn(-1, fBottom, mafHigh(nCol) - mfBox, lRec)
        End If
      Else
        If fBottom < mafLow(nCol) Then
          mafLow(nCol) = fBottom
        ElseIf fTop >= mafLow(nCol) + nReversal * mfBox Then
          nCol = AddColumn(1, mafLow(nCol) + mfBox, fTop, lRec)
        End If
      End If
      If nCol >= 0 Then mafLast(nCol) = lRec
      manArray(0)(lRec) = nCol
    Next
  End Sub

  ''' <summary>
  ''' The grid price at or below fPrice (nDir -1) or at or above it (nDir 1).
  ''' </summary>
  Private Function Snap(ByVal fPrice As Single, ByVal nDir As Integer) As Single
    If nDir < 0 Then Return CSng(Math.Floor(fPrice / mfBox + 0.000001) * mfBox)
    Return CSng(Math.Ceiling(fPrice / mfBox - 0.000001) * mfBox)
  End Function

  Private Function AddColumn(ByVal nDir As Integer, ByVal fLow As Single, ByVal fHigh As Single, ByVal lRec As Integer) As Integer
    mafDir.Add(nDir) : mafLow.Add(fLow) : mafHigh.Add(fHigh) : mafFirst.Add(lRec) : mafLast.Add(lRec)
    Return mafDir.Count - 1
  End Function

  ''' <summary>
  ''' afData rows 0-4 per column: direction (1 X, -1 O), lowest box, highest box, first bar, last
  ''' bar; rows 5-6 per box, column by column from the bottom: box price, its column. atColumns
  ''' and atBoxes hold one object per column and per box.
  ''' </summary>
  Public Overrides Sub PointAndFigureData(ByRef atColumns As CPNFColumn(), ByRef nNumColumns As Integer, ByRef atBoxes As CPNFBox(), ByRef nNumBoxes As Integer, ByRef afData As Single()())
    Dim afBoxPrice As New List(Of Single)
    Dim afBoxColumn As New List(Of Single)
    Dim nCol, nBox As Integer

    nNumColumns = 0 : nNumBoxes = 0
    If mafDir Is Nothing Then Exit Sub
    nNumColumns = mafDir.Count
    For nCol = 0 To nNumColumns - 1
      For nBox = 0 To CInt(Math.Round((mafHigh(nCol) - mafLow(nCol)) / mfBox))
        afBoxPrice.Add(mafLow(nCol) + nBox * mfBox) : afBoxColumn.Add(nCol)
      Next
    Next
    nNumBoxes = afBoxPrice.Count
    afData = New Single()() {mafDir.ToArray(), mafLow.ToArray(), mafHigh.ToArray(), mafFirst.ToArray(), mafLast.ToArray(), afBoxPrice.ToArray(), afBoxColumn.ToArray()}
    ReDim atColumns(nNumColumns - 1)
    For nCol = 0 To nNumColumns - 1
      atColumns(nCol) = New CPNFColumn
    Next
    ReDim atBoxes(nNumBoxes - 1)
    For nBox = 0 To nNumBoxes - 1
      atBoxes(nBox) = New CPNFBox
    Next
  End Sub

End Class
