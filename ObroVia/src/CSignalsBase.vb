Option Strict Off
Option Explicit On

''' <summary>
''' Base of the signal lists.
''' </summary>
Public MustInherit Class CSignalsBase

End Class
