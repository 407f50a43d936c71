' Seasonality analysis module contract: Initialize takes a parent handle and whether to load
' settings, Analyze and ShowUI take a symbol key, and MarketRelative and ReferenceSymbol are
' settable options; Dispose is declared directly rather than through IDisposable.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("267844E7-7D00-4d33-8A43-DE64FE8BD513")>
Public Interface ISeasonalityModuleBase
    Sub Initialize(ByVal nParentHandle As Integer, ByVal bLoadSettings As Boolean)

    Sub ShowUI(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Sub Dispose()

    Sub Analyze(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bReloadData As Boolean)

    Property MarketRelative() As Boolean

    Property ReferenceSymbol() As String

End Interface
