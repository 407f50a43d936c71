' Callback that receives a batch of trades for one IOTRTData source as a ByRef tick array and a
' ByRef time array.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("4BEDBA0C-BC0D-42F3-B23D-93B801CB302C")>
Public Interface IOTDataNotifyTicks

    Sub NotifyTrades(ByVal oRTData As IOTRTData, _
     ByRef afTicks() As Single, ByRef adTimes() As Date)

    ReadOnly Property Name() As String

End Interface
