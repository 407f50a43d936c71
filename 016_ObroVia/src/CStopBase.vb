Option Strict Off
Option Explicit On

''' <summary>
''' Base of the stops.
''' </summary>
Public MustInherit Class CStopBase

End Class
