Option Strict Off
Option Explicit On

''' <summary>
''' An order that a trade plan makes for a strategy.
''' </summary>
Public Class COrderStrategy

End Class
