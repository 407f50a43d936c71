' Contract for an indicator that reports its type, plots itself from an INSDP and an indicator
' library, and supplies entry-filter data.
Imports System.Runtime.InteropServices

<Guid("AC93C5F3-E4C2-4048-A650-FD936A5A63B3")> _
Public Interface INSIndicator

    ReadOnly Property IndicatorType() As enuIndicatorType
    Sub Plot(ByVal oDP As INSDP, ByVal oIndicators As INSIndicatorLib, ByVal oPlot As IOTSystemPlot, ByVal oSignals As INSVoteLine)
    ''' <summary>
    ''' Both arrays and bSeperateArrays are ByRef outputs, returned alongside the Boolean result.
    ''' </summary>
    Function GetEntryFilterData(ByVal oDP As INSDP, ByVal oIndicators As INSIndicatorLib, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean


End Interface
