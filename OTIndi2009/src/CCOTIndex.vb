Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' COT index: where the commercials' net longs stand within their range of the last n bars, from
''' 0 (lowest) to 100 (highest). Parameter 0 is n; bars before the first full range are 0.
''' </summary>
Public NotInheritable Class CCOTIndex
  Inherits CIndicatorBase

  ''' <summary>
  ''' Each bar from nPeriods - 1 on takes the lowest and highest net longs over the nPeriods bars
  ''' ending there and scales its own value between them; e.g. window 10, 30, 20 gives 100 * (20 -
  ''' 10) / (30 - 10) = 50.
  ''' </summary>
  Private Function Index(ByVal oDP As CNSDPBase) As Single()
    Dim afNet() As Single = CCOTNetLongs.NetLongs(oDP)
    Dim nPeriods As Integer = CInt(mafParamValue(0))
    Dim afIndex() As Single
    Dim fMin, fMax As Single
    Dim lRec, n As Integer

    ' Nothing here stops Plot from drawing and makes GetEntryFilterData return False.
    If afNet Is Nothing Then Return Nothing
    ' The fresh array holds zeros, which stand for the early bars that are never filled.
    ReDim afIndex(afNet.Length - 1)
    For lRec = nPeriods - 1 To afNet.Length - 1
      fMin = afNet(lRec)
      fMax = afNet(lRec)
      For n = lRec - nPeriods + 1 To lRec - 1
        fMin = Math.Min(fMin, afNet(n))
        fMax = Math.Max(fMax, afNet(n))
      Next
      ' A flat window, and every bar when nPeriods is 1, would divide by zero, so such bars stay
      ' 0.
      If fMax > fMin Then afIndex(lRec) = 100 * (afNet(lRec) - fMin) / (fMax - fMin)
    Next
    Return afIndex
  End Function

  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
    Dim afData() As Single = Index(oDP)

    If afData IsNot Nothing Then
      oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0), afData, afData)
    End If
  End Sub

  Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
    If mafParamValue(0) < 1 Then
      sErrorDescription = "Periods cannot be less than one (1)."
      Return False
    End If
    Return True
  End Function

  Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
    afLongIndicator = Index(oDP)
    ' Long and short get the same array.
    afShortIndicator = afLongIndicator
    bSeperateArrays = False
    Return afLongIndicator IsNot Nothing
  End Function

End Class
