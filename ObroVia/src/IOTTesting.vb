' Declares test-harness services: running tests, building numbered or focus-list data sets into
' data providers, dumping data, creating profiles and plots, checking bar counts and choosing a
' random focus-list symbol. Results come back through ByRef arguments alongside a Boolean, as in
' RunTests with sResults and nFailedTests.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("708FD843-D65D-4639-B8D7-35AA60E5D0EF")> Public Interface IOTTesting

    Function RunTests(ByRef sResults As String, ByRef nFailedTests As Integer) As Boolean

    Sub CreateDataSet(ByVal nDataSet As Integer, ByVal oDP As IOTDP, ByVal nNumRec As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bZZ As Boolean)

    Sub DumpData(ByVal oDP As IOTDP, ByVal sSymbol As String)

    Sub GetFocusListData(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef aoDP() As IOTDP, ByRef nNumSymbols As Integer)

    Sub CreateStandardProfile(ByVal sProfileName As String, ByVal bFutures As Boolean, ByVal sImportList As String, ByVal nNumBarsToLoad As Integer)

    ''' <summary>
    ''' A False result can come with text in the ByRef sError for reporting.
    ''' </summary>
    Function CheckMinBars(ByVal nNumBars As Integer, ByRef sError As String) As Boolean

    Function CreatePlot(ByVal sPlotName As String, ByVal oDP As IOTDP, ByVal oGraphMgr As IOTGraphManager) As IOTSystemPlotEx

    ReadOnly Property GetDP() As IOTDP
    ReadOnly Property GetGraphManager() As IOTGraphManager

    Property Testing() As Boolean

    Function FLRandomSymbol(ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nType As enuSymbolType) As Boolean

End Interface
