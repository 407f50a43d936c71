Option Strict Off
Option Explicit On

''' <summary>
''' One column of a point-and-figure chart.
''' </summary>
Public Class CPNFColumn

End Class
