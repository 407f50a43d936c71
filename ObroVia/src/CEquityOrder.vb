Option Strict Off
Option Explicit On

''' <summary>
''' An order as the equity calculation keeps it.
''' </summary>
Public Class CEquityOrder

End Class
