Option Strict Off
Option Explicit On

''' <summary>
''' The signal list a system fills and a plot draws.
''' </summary>
Public Interface IOTSignals

End Interface
