' Manages the graphs on a picture. Graphs are added to a chart zone and deleted, and system plots
' are created for a data series and removed. Input events arrive as a point only, without the
' rectangle that IOTGraph methods take.
Imports System.Runtime.InteropServices

<Guid("24FE7DBF-5598-49CC-AEBD-85FE8C65849B")>
Public Interface IOTGraphManager
    Sub AddGraph(ByVal oGraph As IOTGraph, ByVal nChartZone As enuPCDChartZone)
    ''' <summary>
    ''' oGraph is a ByRef Object, so the call can reset the caller's variable, for example to
    ''' Nothing.
    ''' </summary>
    Sub DeleteGraph(ByRef oGraph As Object)
    Function CreateSystemPlot(ByVal oDP As IOTDP, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sCaption As String, ByVal sName As String, ByVal nPlotType As enuPlotType, ByVal sProgId As String, ByVal oChild As Object) As IOTSystemPlotEx
    Sub DeleteSystemPlot(ByVal oSystemPlot As IOTSystemPlotEx)
    ReadOnly Property SelectedGraph() As IOTGraph
    ReadOnly Property OTPicture() As IOTPicture
    Property GraphMode() As enuPCDGraphMode
    Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean
    Function DoubleClick(ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
End Interface
