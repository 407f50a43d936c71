' Repeats the drawing calls of IOTSystemPlot, adds PlotPriceSignals, and adds the life cycle and
' state of a plot bound to a chart. That state is a graph manager, data provider, periodicity,
' compression, caption, plot type, chart zone, palette and a list of graphs. The interface does
' not inherit IOTSystemPlot, so a class must implement both explicitly to be reachable through
' either one. Initialize sets a plot up and Terminate tears it down.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
''' <summary>
''' Changing this Guid or the member layout breaks COM clients already compiled against the
''' interface.
''' </summary>
<Guid("D661227B-9F45-4B0C-8F95-287F2ED0DBE7")> Public Interface IOTSystemPlotEx


    ''' <summary>
    ''' GraphManager, Periodicity, Compression, PlotType and Caption have no setter in this
    ''' interface, so through it they can be supplied only here. DP and PlotArea, which also arrive
    ''' here, stay writable afterwards.
    ''' </summary>
    Sub Initialize(ByVal oManager As IOTGraphManager, ByVal oDP As IOTDP, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sCaption As String, ByVal nPlotType As enuPlotType, ByVal nPlotarea As enuPCDChartZone)

    Property DP() As IOTDP

    Sub Terminate(ByVal bGraphsOnly As Boolean)

    ReadOnly Property GraphManager() As IOTGraphManager

    ReadOnly Property Periodicity() As enuPeriodicity

    ReadOnly Property Compression() As Short

    ''' <summary>
    ''' GetChild and SetChild pass a late-bound Object. Callers either cast the result or use late
    ''' binding, which Option Strict Off permits.
    ''' </summary>
    Function GetChild() As Object

    Sub SetChild(ByVal oVal As Object)

    Property ProgID() As String

    Property PlotArea() As enuPCDChartZone

    Property DisablePlotting() As Boolean

    Property Selected() As Boolean

    ''' <summary>
    ''' Default property: for a variable p of this type, p(nPalletIndex) reads the same as
    ''' p.Palette(nPalletIndex). VB allows this only because the property takes a parameter.
    ''' </summary>
    Default ReadOnly Property Palette(ByVal nPalletIndex As enuPCDPalette) As Integer

    ''' <summary>
    ''' Exists only here. Code holding only an IOTSystemPlot has no call that draws price signals
    ''' from an IOTSignals object.
    ''' </summary>
    Sub PlotPriceSignals(ByVal oSignals As IOTSignals)

    Sub PlotPriceLine(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotPriceIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotPricePolyLine(ByRef anRecords() As Integer, ByRef afValues() As Single, ByVal nNumValues As Integer, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotPriceText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, ByRef ofont As Object, ByVal nFormat As enuTextFormat)

    Sub PlotPriceText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String)

    Sub PlotPriceMultiPolyLine(ByRef afX(,) As Single, ByRef afY(,) As Single, ByRef anBox() As Integer, ByRef anNumPoints() As Integer, ByRef anStyleIndex() As Short, ByVal nNumLines As Integer, ByRef alLineColor() As Integer, ByRef anLineStyle() As enuLineStyle, ByRef anLineWidth() As Short)


    Sub PlotPriceVerticalMarker(ByVal lRecords As Integer, ByVal fHigh As Single, ByVal fLow As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotPriceLineEx(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal nStartBarPos As enuBarPos, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal nEndBarPos As enuBarPos, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short)

    Sub PlotVolumeSignals(ByVal oSignal As IOTSignals)
    Sub PlotVolumeLine(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotVolumeIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotVolumePolyLine(ByRef anRecords() As Integer, ByRef afValues() As Single, ByVal nNumValues As Integer, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short)

    Sub PlotVolumeText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, ByRef ofont As Object, ByVal nFormat As enuTextFormat)

    Sub PlotVolumeText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String)

    Sub PlotFullSignals(ByVal oSignal As IOTSignals, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullLine(ByVal lStartRecord As Integer, ByVal fStartValue As Single, ByVal lEndRecord As Integer, ByVal fEndValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)


    Sub PlotFullIndicator(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)


    Sub PlotFullPolyLine(ByRef anRecords() As Integer, ByRef afValues() As Single, ByVal nNumValues As Integer, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal lLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, ByRef ofont As Object, ByVal nFormat As enuTextFormat)

    Sub PlotFullText(ByVal lRecord As Integer, ByVal fValue As Single, ByVal sText As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullHistogram(ByVal lStartRecord As Integer, ByVal lEndRecord As Integer, ByVal fLevel As Single, ByRef afValues() As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullScaleAuto(ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotFullScaleCustom(ByVal nNumTicks As Short, ByRef afValues() As Single, ByRef asText() As String, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single, ByVal bDefaultLabels As Boolean, ByVal lScaleColor As Integer)

    Sub PlotFullMultiPolyLine(ByRef afX(,) As Single, ByRef afY(,) As Single, ByRef anBox() As Integer, ByRef anNumPoints() As Integer, ByRef anStyleIndex() As Short, ByVal nNumLines As Integer, ByRef alLineColor() As Integer, ByRef anLineStyle() As enuLineStyle, ByRef anLineWidth() As Short, ByRef afScaleMinValue() As Single, ByRef afScaleMaxValue() As Single)

    Sub PlotPriceEngulfRect(ByVal lStartRec As Integer, ByVal lEndRec As Integer, ByVal fHighValue As Single, ByVal fLowValue As Single, ByVal lLineColor As Integer, ByVal nLineStyle As enuLineStyle, ByVal nLineWidth As Short)

    ReadOnly Property PlotType() As enuPlotType
    ''' <summary>
    ''' Name is read-write, whereas Caption can be set through this interface only by Initialize's
    ''' sCaption.
    ''' </summary>
    Property Name() As String
    ReadOnly Property Caption() As String

    ''' <summary>
    ''' Gets the pointer position together with an origin and a size. The Boolean result lets the
    ''' caller decide whether to offer the event elsewhere.
    ''' </summary>
    Function MouseHandled(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

    Function ContainsGraph(ByVal oFindGraph As IOTGraph) As Boolean

    ''' <summary>
    ''' Each added graph gets its own enuPCDChartZone, separate from the plot's PlotArea property.
    ''' </summary>
    Sub AddGraph(ByVal oGraphToAdd As IOTGraph, ByVal nZone As enuPCDChartZone)

    Function NumGraphs() As Integer

    ''' <summary>
    ''' Whether lIndex starts at 0 or 1 depends on the implementation, so check that before looping
    ''' up to NumGraphs.
    ''' </summary>
    Function GetGraph(ByVal lIndex As Integer) As IOTGraph

End Interface
