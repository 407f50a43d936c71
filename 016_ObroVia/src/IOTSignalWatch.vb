Option Strict Off
Option Explicit On

''' <summary>
''' The main program as its plug-ins see it.
''' </summary>
Public Interface IOTSignalWatch

End Interface
