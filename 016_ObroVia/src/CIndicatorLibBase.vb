Option Strict Off
Option Explicit On

''' <summary>
''' Base of the indicator library.
''' </summary>
Public MustInherit Class CIndicatorLibBase

End Class
