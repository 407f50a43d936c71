Option Strict Off
Option Explicit On

''' <summary>
''' Base of a strategy's voted signals; the symbol they belong to is set when the strategy runs on
''' another symbol.
''' </summary>
Public MustInherit Class CVotingSignalsBase

    Public MustOverride Sub SetSymbol(ByVal sSymbol As String)
    Public MustOverride Sub SetCountry(ByVal sCountry As String)
    Public MustOverride Sub SetExchange(ByVal sExchange As String)
    Public MustOverride Sub SetSymbolType(ByVal nSymbolType As enuSymbolType)

End Class
