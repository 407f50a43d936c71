Option Strict Off
Option Explicit On

''' <summary>
''' A symbol's real-time data source, handed to each IOTDataNotify listener.
''' </summary>
Public Interface IOTRTData

End Interface
