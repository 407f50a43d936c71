Option Strict Off
Option Explicit On

''' <summary>
''' Base of a strategy's stored results: per symbol, periodicity, compression and item, a list of
''' named value arrays.
''' </summary>
Public MustInherit Class CVotingResultBase

    ''' <summary>
    ''' The results of the strategy sUniqueId for the given symbol, or Nothing.
    ''' </summary>
    Public MustOverride Function GetResult(ByVal sUniqueId As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As CVotingResultBase
    ''' <summary>
    ''' Stores the first nNumItems entries of atResults under sItem.
    ''' </summary>
    Public MustOverride Sub SaveResults(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByVal nNumItems As Integer, ByVal atResults() As TypeResult)
    ''' <summary>
    ''' Fills atResults with what is stored under sItem and returns their number.
    ''' </summary>
    Public MustOverride Function LoadResults(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByRef atResults() As TypeResult) As Integer

End Class
