Option Strict Off
Option Explicit On

''' <summary>
''' Base of the plots that systems draw on.
''' </summary>
Public MustInherit Class CSystemPlotBase

End Class
