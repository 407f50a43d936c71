Option Strict Off
Option Explicit On

''' <summary>
''' Base of a plot that also knows its kind and the chart's colours, as in IOTSystemPlotEx.
''' </summary>
Public MustInherit Class CSystemPlotExBase
    Inherits CSystemPlotBase

    ''' <summary>
    ''' The chart's colour for a palette entry, so oPlot(nIndex) reads it.
    ''' </summary>
    Default Public MustOverride ReadOnly Property Palette(ByVal nPalletIndex As enuPCDPalette) As Integer

    Public MustOverride ReadOnly Property PlotType() As enuPlotType

End Class
