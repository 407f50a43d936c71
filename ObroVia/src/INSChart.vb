' Exposes a chart's record count, dates, backtest date range and data providers, and lets callers
' change periodicity and compression or mark the chart dirty with a reason.
Imports System.Runtime.InteropServices

<Guid("9F9B0396-C906-4DE2-8E73-B2F781749B3E")> _
Public Interface INSChart

    Property NumRec() As Integer
    Property RightDate() As Date
    Property BTStartDate() As Date
    Property BTEndDate() As Date
    ReadOnly Property DP() As IOTDP
    ''' <summary>
    ''' Because DPEx is the Default property, it can be read with index syntax on the chart object
    ''' itself, taking a periodicity and a compression.
    ''' </summary>
    Default ReadOnly Property DPEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP
    Sub SetDirty(ByVal sReason As String)
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Sub SetMenuEvent(ByVal oEvent As INSChartMenuEvents)
    Property AutoScale() As Boolean
    Property AutoScaleLockVisible() As Boolean
    Property Template() As Object
    ReadOnly Property ChartHandle() As Integer

End Interface
