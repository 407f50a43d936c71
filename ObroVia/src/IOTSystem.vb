' Declares what a trading system provides: its class, advisor text and measurement count, signals
' built for a record range, drawing through an IOTSystemPlot, and measurements filled one index at
' a time. CreatePlot and CalculateSystemMeasurements take the same IOTSignals type that
' CreateSignals receives, so one signals object can carry results between the three calls.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("7197EF84-E2D6-42E0-B2E9-3BBA2E070BFE")> Public Interface IOTSystem

    ReadOnly Property [Class]() As enuSystemClass

    ReadOnly Property AdvisorText() As String


    ReadOnly Property NumMeasurements() As Integer

    Sub CreateSignals(ByVal lStartRec As Integer, ByVal lEndRec As Integer, ByVal oDP As INSDP, ByVal oSignals As IOTSignals, ByVal oIndicators As INSIndicatorLib)

    Sub CreatePlot(ByVal oDP As INSDP, ByVal osignals As IOTSignals, ByVal oIndicators As INSIndicatorLib, ByVal oPlot As IOTSystemPlot)

    ''' <summary>
    ''' afMeasurement is ByRef, so an implementation may replace or resize the caller's array
    ''' instead of only writing into it.
    ''' </summary>
    Sub CalculateSystemMeasurements(ByVal lStartRec As Integer, ByVal lEndRec As Integer, ByVal oDP As INSDP, ByVal oSignals As IOTSignals, ByVal oIndicators As INSIndicatorLib, ByVal nIndex As Integer, ByRef afMeasurement() As Single)

End Interface
