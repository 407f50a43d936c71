Option Strict Off
Option Explicit On

''' <summary>
''' What a strategy block tells about its stops.
''' </summary>
Public Interface INSStopInfo

End Interface
