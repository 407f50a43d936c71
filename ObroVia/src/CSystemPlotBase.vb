Option Strict Off
Option Explicit On

''' <summary>
''' Base of the plots that systems draw on: the price pane and the full (own-scale) pane of a chart,
''' as in IOTSystemPlot. The chart supplies the drawing.
''' </summary>
Public MustInherit Class CSystemPlotBase

    ''' <summary>
    ''' Draws afValues from lStartRecord to lEndRecord on the price scale.
    ''' </summary>
    Public MustOverride Sub PlotPriceIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Public MustOverride Sub PlotPriceVerticalMarker(ByVal lRecords As Integer, ByVal fHigh As Single, ByVal fLow As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    ''' <summary>
    ''' Draws afValues on the indicator's own scale; the scale bounds are ByRef arrays shared by the
    ''' calls of one plot.
    ''' </summary>
    Public MustOverride Sub PlotFullIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    ''' <summary>
    ''' A custom scale of nNumTicks labelled lines; afValues and asText are paired by index.
    ''' </summary>
    Public MustOverride Sub PlotFullScaleCustom(ByVal nNumTicks As Short, ByRef afValues() As Single, ByRef asText() As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single, ByVal bDefaultLabels As Boolean, ByVal lScaleColor As Integer)

End Class
