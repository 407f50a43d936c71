Option Strict Off
Option Explicit On

''' <summary>
''' Seasonality figures for a symbol, handed to its price series.
''' </summary>
Public Interface IOTSeasonalityData

End Interface
