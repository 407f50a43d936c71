' Callback contract for real-time data listeners. NotifyTick carries trade and last-tick flags,
' NotifyBars carries a bar count for a periodicity/compression pair, and NotifyChange covers other
' data events. Option Strict Off here permits late binding and implicit narrowing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("195A22CF-89F6-4D2A-AC05-CC5736490A96")>
Public Interface IOTDataNotify

    Sub NotifyTick(ByVal oRTData As IOTRTData, _
       ByVal bTrade As Boolean, ByVal bLastTick As Boolean)

    Sub NotifyBars(ByVal oRTData As IOTRTData, _
         ByVal nPeriodicity As enuPeriodicity, _
         ByVal nCompression As Short, ByVal nNumBars As Integer)

    Sub NotifyChange(ByVal oRTData As IOTRTData, _
         ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, _
         ByVal nCompression As Short)

    ReadOnly Property Name() As String

    ReadOnly Property IsChart() As Boolean

End Interface
