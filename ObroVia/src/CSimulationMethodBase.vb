Option Strict Off
Option Explicit On

''' <summary>
''' The base of the portfolio simulation methods that an equity calculation offers: each has a name
''' to pick it by and can be switched off.
''' </summary>
Public MustInherit Class CSimulationMethodBase

    Public Property Name() As String = ""
    Public Property Enabled() As Boolean = True

End Class
