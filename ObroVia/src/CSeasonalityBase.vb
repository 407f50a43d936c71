Option Strict Off
Option Explicit On

''' <summary>
''' Base of the seasonality figures that a price series carries.
''' </summary>
Public MustInherit Class CSeasonalityBase
    Implements IOTSeasonalityData

End Class
