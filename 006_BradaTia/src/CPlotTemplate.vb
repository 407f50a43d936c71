Option Strict Off
Option Explicit On

''' <summary>
''' A plot of a chart template: where it is drawn (PlotArea), what kind of plot it is, the
''' plottable that draws it and the ProgID that creates that plottable.
''' </summary>
Public Class CPlotTemplate

    Public PlotArea As ObroVia.enuPCDChartZone
    Public Type As ObroVia.enuPlotType
    Public Plottable As ObroVia.CPlottableBase
    Public ProgID As String = ""

End Class
