Option Strict Off
Option Explicit On

''' <summary>
''' One box of a point-and-figure chart.
''' </summary>
Public Class CPNFBox

End Class
