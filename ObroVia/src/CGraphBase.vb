Option Strict Off
Option Explicit On

''' <summary>
''' Base of the chart's graphs.
''' </summary>
Public MustInherit Class CGraphBase

End Class
