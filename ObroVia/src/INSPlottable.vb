Option Strict Off
Option Explicit On

''' <summary>
''' Anything that a chart template can hold and plot: indicators, stops, patterns and trade plans.
''' </summary>
Public Interface INSPlottable

    ReadOnly Property Name() As String

    ReadOnly Property PlotType() As enuPlotType

    Sub Dispose()

End Interface
