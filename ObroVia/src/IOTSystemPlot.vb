' Declares the drawing calls a trading system makes against a chart. Every member name starts with
' PlotPrice, PlotVolume or PlotFull, and these prefixes split the calls into three areas.
' Horizontal positions are record numbers and vertical positions are values. Line colours are
' Integer and styles are enuLineStyle. Every PlotFull call also carries afScaleMinValue and
' afScaleMaxValue ByRef, so a run of full-area calls can share one pair of scale-bound arrays and
' see each other's updates to them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
''' <summary>
''' The fixed Guid gives the interface its COM identity. COM clients bound to it keep working only
''' while both the Guid and the member order and signatures stay as they are.
''' </summary>
<Guid("2AF87A87-027C-44B1-9B4E-11D2D5F39DB8")> Public Interface IOTSystemPlot

    ''' <summary>
    ''' Takes two (record, value) endpoints plus colour, style and width. For example, record 10 at
    ''' 1.5 to record 20 at 2.0 spans ten record steps.
    ''' </summary>
    Sub PlotPriceLine(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    ''' <summary>
    ''' There is no per-value record array, only a start and an end record, so an implementation can
    ''' place each element of afValues only from its position within that range.
    ''' </summary>
    Sub PlotPriceIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    ''' <summary>
    ''' Points come as the parallel arrays anRecords and afValues, and the count to use is passed
    ''' separately in nNumValues.
    ''' </summary>
    Sub PlotPricePolyLine(ByRef anRecords() As Integer, ByRef afValues() As Single, ByVal nNumValues As Integer, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    ''' <summary>
    ''' oColor and ofont are typed Object. Under Option Strict Off the compiler accepts any value
    ''' for them, and a wrong type shows up only at run time.
    ''' </summary>
    Sub PlotPriceText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, ByRef ofont As Object, ByVal nFormat As enuTextFormat)

    ''' <summary>
    ''' Short overload with position and text only; size, colour, font and format are left to the
    ''' implementation.
    ''' </summary>
    Sub PlotPriceText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String)

    ''' <summary>
    ''' Draws several polylines in one call from two-dimensional coordinate arrays. anNumPoints and
    ''' the colour, style and width arrays are one-dimensional, and nNumLines gives the line count.
    ''' </summary>
    Sub PlotPriceMultiPolyLine(ByRef afX(,) As Single, ByRef afY(,) As Single, ByRef anBox() As Integer, ByRef anNumPoints() As Integer, ByRef anStyleIndex() As Short, ByVal nNumLines As Integer, ByRef alLineColor() As Integer, ByRef anLineStyle() As enuLineStyle, ByRef anLineWidth() As Short)


    ''' <summary>
    ''' Takes one record and a high/low pair instead of a start and end record.
    ''' </summary>
    Sub PlotPriceVerticalMarker(ByVal lRecords As Integer, ByVal fHigh As Single, ByVal fLow As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    ''' <summary>
    ''' Like PlotPriceLine but with an enuBarPos for each end. The width parameter is named
    ''' nLineWidth here, not lLineWidth, which matters to callers using named arguments.
    ''' </summary>
    Sub PlotPriceLineEx(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal nStartBarPos As enuBarPos, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal nEndBarPos As enuBarPos, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short)

    ''' <summary>
    ''' Volume signals take a whole IOTSignals object, while the other volume calls take explicit
    ''' coordinates.
    ''' </summary>
    Sub PlotVolumeSignals(ByVal oSignal As IOTSignals)
    Sub PlotVolumeLine(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotVolumeIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotVolumePolyLine(ByRef anRecords() As Integer, ByRef afValues() As Single, ByVal nNumValues As Integer, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotVolumeText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, ByRef ofont As Object, ByVal nFormat As enuTextFormat)

    Sub PlotVolumeText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String)

    ''' <summary>
    ''' Because the scale arrays are ByRef, an implementation can widen or replace them, and the
    ''' caller sees the result after the call returns.
    ''' </summary>
    Sub PlotFullSignals(ByVal oSignal As IOTSignals, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullLine(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)


    Sub PlotFullIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)


    Sub PlotFullPolyLine(ByRef anRecords() As Integer, ByRef afValues() As Single, ByVal nNumValues As Integer, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, ByRef ofont As Object, ByVal nFormat As enuTextFormat)

    Sub PlotFullText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    ''' <summary>
    ''' Besides the record range and values, takes one fLevel shared by the whole histogram.
    ''' </summary>
    Sub PlotFullHistogram(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByVal fLevel As Single, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    ''' <summary>
    ''' Auto scaling takes only the bound arrays.
    ''' </summary>
    Sub PlotFullScaleAuto(ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    ''' <summary>
    ''' Custom scaling also takes nNumTicks with the parallel tick arrays afValues and asText, a
    ''' bDefaultLabels flag and a scale colour.
    ''' </summary>
    Sub PlotFullScaleCustom(ByVal nNumTicks As Short, ByRef afValues() As Single, ByRef asText() As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single, ByVal bDefaultLabels As Boolean, ByVal lScaleColor As Integer)

    Sub PlotFullMultiPolyLine(ByRef afX(,) As Single, ByRef afY(,) As Single, ByRef anBox() As Integer, ByRef anNumPoints() As Integer, ByRef anStyleIndex() As Short, ByVal nNumLines As Integer, ByRef alLineColor() As Integer, ByRef anLineStyle() As enuLineStyle, ByRef anLineWidth() As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    ''' <summary>
    ''' A record range combined with a high/low pair gives the two corners of a rectangle in
    ''' record/value space.
    ''' </summary>
    Sub PlotPriceEngulfRect(ByVal lStartRec As Integer, ByVal lEndRec As Integer, ByVal fHighValue As Single, ByVal fLowValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short)

End Interface
