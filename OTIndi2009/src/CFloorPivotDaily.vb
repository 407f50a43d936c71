Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia

''' <summary>
''' Floor pivot levels for intraday bars: every bar of a day gets the level worked from the
''' previous day's high, low and last close. Parameter 0 is the level, as in CFloorPivot.
''' </summary>
Public NotInheritable Class CFloorPivotDaily
  Inherits CFloorPivot

  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
    Dim sFuncName As String = String.Empty
    Dim afData() As Single
    Dim adDate() As Date = oDP.ArrDate()
    Dim lStart As Integer

    Try
      ' The bars of the first day have no previous day, so the line starts on the second day.
      Do While lStart < oDP.NumRec AndAlso adDate(lStart).Date = adDate(0).Date
        lStart += 1
      Loop
      If lStart < oDP.NumRec AndAlso GetEntryFilterData(oDP, oIndicators, afData, afData, False) Then
        oPlot.PlotPriceIndicator(lStart, oDP.NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0))
      End If
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)
    End Try
  End Sub

  Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
    Dim afHigh() As Single = oDP.ArrHigh()
    Dim afLow() As Single = oDP.ArrLow()
    Dim afClose() As Single = oDP.ArrClose()
    Dim adDate() As Date = oDP.ArrDate()
    Dim afLevel(oDP.NumRec - 1) As Single
    Dim fLevel, fHigh, fLow As Single
    Dim bPrevDay As Boolean
    Dim lRec, lDayStart As Integer

    For lRec = 0 To oDP.NumRec - 1
      If lRec > 0 AndAlso adDate(lRec).Date <> adDate(lRec - 1).Date Then
        ' A new day: the day just ended (bars lDayStart to lRec - 1) gives today's level.
        fHigh = afHigh(lDayStart)
        fLow = afLow(lDayStart)
        For n As Integer = lDayStart + 1 To lRec - 1
          fHigh = Math.Max(fHigh, afHigh(n))
          fLow = Math.Min(fLow, afLow(n))
        Next
        fLevel = CFloorPivot.Level(fHigh, fLow, afClose(lRec - 1), CInt(mafParamValue(0)))
        bPrevDay = True
        lDayStart = lRec
      End If
      If bPrevDay Then afLevel(lRec) = fLevel
    Next

    afLongIndicator = afLevel
    afShortIndicator = afLevel
    bSeperateArrays = False
    Return True
  End Function

End Class
