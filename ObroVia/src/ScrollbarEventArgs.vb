Option Strict Off
Option Explicit On

''' <summary>
''' The scroll bar event of the chart: which bar moved and its new value.
''' </summary>
Public Class ScrollbarEventArgs
    Inherits EventArgs

    Public Direction As ScrollDirection
    Public Value As Integer

End Class
