Option Strict On
Option Explicit On

Imports ObroVia
Imports ObroVia.CPatternBase

''' <summary>
''' Draws a series' patterns on a chart: a marker over the last bar of each, green for a long
''' pattern and red for a short one.
''' </summary>
Public Class CPatternPlotManager

    ''' <summary>
    ''' The lengths of the patterns kept (bits, see CPatternUtils.WithinTerm).
    ''' </summary>
    <Flags()> _
    Public Enum enuPatternTerm
        enuPatternTermShort = 1
        enuPatternTermMedium = 2
        enuPatternTermLong = 4
        enuPatternTermAll = 7
    End Enum

    Friend Shared Sub PlotResults(ByVal oDP As CNSDPBase, ByVal atResults() As TypePatternResult, ByVal oPlot As CSystemPlotBase)
        For Each tResult As TypePatternResult In atResults
            oPlot.PlotPriceVerticalMarker(tResult.nEndRec, oDP.High(tResult.nEndRec), oDP.Low(tResult.nEndRec), _
                ColorTranslator.ToOle(If(tResult.nDirection = enuSignalSign.enuLong, Color.Green, Color.Red)), enuLineStyle.enuLineStyleSolid, 2)
        Next
    End Sub

End Class
