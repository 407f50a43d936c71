' Live positions held as IPosition objects, identified by a five-part key of account, symbol,
' country, exchange and symbol type. The default Position property and ContainsPosition take that
' full key, while the counting, listing and symbol functions filter by account name alone.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("1F94135B-F254-45B7-8BD0-459E30AA5740")>
Public Interface IPositionCollection

#Region "Methods"

    Sub ClearPositions()

    Sub RemovePosition(ByVal oPosition As IPosition)

    Function ContainsPosition(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

    Function IndexOfPosition(ByVal oPosition As IPosition) As Integer

    Function PositionsByAccount(ByVal sAccountName As String) As IPosition()

    Sub AddPosition(ByVal oPosition As IPosition)

    Function NumLong(ByVal sAccountName As String) As Integer

    Function NumActive(ByVal sAccountName As String) As Integer

    Function NumPending(ByVal sAccountName As String) As Integer

    'sAccountName can be null
    Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer



#End Region

#Region "Properties"
    ''' <summary>
    ''' Default indexer keyed by the same five values as ContainsPosition; it is read-write, so a
    ''' position can also be assigned through it.
    ''' </summary>
    Default Property [Position](ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPosition
    ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer

    ReadOnly Property Positions() As IPosition()

    ReadOnly Property NumPositions() As Integer

#End Region

End Interface
