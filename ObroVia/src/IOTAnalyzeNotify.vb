' Callback contract for objects that listen to an analysis. NotifyVote reports a vote for one
' periodicity/compression pair, and NotifyChange reports pointer or status changes. Option Strict
' On rejects implicit narrowing conversions here.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("2463DB89-A716-46B0-9D27-1C18D6BC4D80")>
Public Interface IOTAnalyzeNotify

    <Guid("27F40381-9FD3-4116-B69A-0C4A4146D9CE")>
    Enum enuAnalysisChangedType
        enuAnalysis_SeizePtrUsage = 0
        enuAnalysis_PtrChanged = 1
        'The IOTAnalysis object changed its state
        'like Running, Stop, Paused, etc...
        enuAnalysis_StatusChanged = 2
    End Enum


    Sub NotifyVote(ByVal oAnalysis As IAnalyze, _
        ByVal nPeriodicity As enuPeriodicity, _
        ByVal nCompression As Short)

    Sub NotifyChange(ByVal oAnalysis As IAnalyze, _
         ByVal nMessage As enuAnalysisChangedType, _
         ByVal nPeriodicity As enuPeriodicity, _
         ByVal nCompression As Short)

    ReadOnly Property Name() As String

End Interface
