Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The commercials' net long position (long less short) of a future's COT reports, carried onto
''' its bars. No data without COT reports.
''' </summary>
Public NotInheritable Class CCOTNetLongs
  Inherits CIndicatorBase

  ''' <summary>
  ''' The commercials' net longs per bar; Nothing when the series has no COT data.
  ''' </summary>
  Friend Shared Function NetLongs(ByVal oDP As CNSDPBase) As Single()
    Dim oCOT As New CCalc_DPCOTData

    If oDP.COTCmdtyData() Is Nothing Then Return Nothing
    oCOT.Calculate(oDP)
    Return oCOT.ArraySingleData(0)
  End Function

  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
    Dim afData() As Single = NetLongs(oDP)

    If afData IsNot Nothing Then
      oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0), afData, afData)
    End If
  End Sub

  Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
    Return True
  End Function

  Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
    afLongIndicator = NetLongs(oDP)
    afShortIndicator = afLongIndicator
    bSeperateArrays = False
    Return afLongIndicator IsNot Nothing
  End Function

End Class
