Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Seasonal pattern of a series: on each bar, the average over the earlier years of the series of
''' the percent change from that year's first close to its close on the same day of the year (the
''' last bar on or before it). Bars with no earlier year are 0.
''' </summary>
Public NotInheritable Class CSeasonalityIndicator
  Inherits CIndicatorBase

  Private Shared Function Seasonality(ByVal oDP As CNSDPBase) As Single()
    Dim afClose() As Single = oDP.ArrClose()
    Dim adDate() As Date = oDP.ArrDate()
    Dim afSeason(oDP.NumRec - 1) As Single
    ' The first bar of each year, in order.
    Dim colYearStart As New List(Of Integer)
    Dim lRec, lYear, lBar, nYears As Integer
    Dim fSum As Single

    For lRec = 0 To oDP.NumRec - 1
      If lRec = 0 OrElse adDate(lRec).Year <> adDate(lRec - 1).Year Then colYearStart.Add(lRec)
    Next

    For lRec = 0 To oDP.NumRec - 1
      fSum = 0
      nYears = 0
      For Each lYear In colYearStart
        If adDate(lYear).Year >= adDate(lRec).Year Then Exit For
        ' The last bar of that year on or before this bar's month and day.
        lBar = -1
        For n As Integer = lYear To oDP.NumRec - 1
          If adDate(n).Year <> adDate(lYear).Year OrElse _
             adDate(n).Month * 100 + adDate(n).Day > adDate(lRec).Month * 100 + adDate(lRec).Day Then Exit For
          lBar = n
        Next
        If lBar >= 0 AndAlso afClose(lYear) <> 0 Then
          fSum += 100 * (afClose(lBar) / afClose(lYear) - 1)
          nYears += 1
        End If
      Next
      If nYears > 0 Then afSeason(lRec) = fSum / nYears
    Next
    Return afSeason
  End Function

  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
    Dim afData() As Single = Seasonality(oDP)

    oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0), afData, afData)
  End Sub

  Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
    Return True
  End Function

  Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
    afLongIndicator = Seasonality(oDP)
    afShortIndicator = afLongIndicator
    bSeperateArrays = False
    Return True
  End Function

End Class
