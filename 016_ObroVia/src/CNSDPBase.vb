Option Strict Off
Option Explicit On

''' <summary>
''' Base of the price series.
''' </summary>
Public MustInherit Class CNSDPBase

End Class
