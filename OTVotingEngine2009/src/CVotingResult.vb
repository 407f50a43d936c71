Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' A strategy's stored results: per block and symbol a result of its own, which keeps per time
''' frame and item a list of named value arrays.
''' </summary>
Public Class CVotingResult
    Inherits CVotingResultBase

    ''' <summary>
    ''' Child results are keyed by block unique ID, symbol, country, exchange and symbol type
    ''' number, joined with "|". Case is ignored, so IDs or symbols that differ only in case share
    ''' one child.
    ''' </summary>
    Private mcolResults As New Dictionary(Of String, CVotingResult)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Stored arrays are keyed by periodicity number, compression and item name joined with "|".
    ''' For example, compression 1 and item "Close" end the key in "|1|Close". Case is ignored here
    ''' too.
    ''' </summary>
    Private mcolItems As New Dictionary(Of String, TypeResult())(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Makes the child on the first request and returns that same instance afterwards, so results
    ''' saved through it are there on the next call.
    ''' </summary>
    Public Overrides Function GetResult(ByVal sUniqueId As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As CVotingResultBase
        Dim sKey As String = String.Join("|", sUniqueId, sSymbol, sCountry, sExchange, CInt(nSymbolType))
        If Not mcolResults.ContainsKey(sKey) Then mcolResults(sKey) = New CVotingResult
        Return mcolResults(sKey)
    End Function

    ''' <summary>
    ''' Copies the first nNumItems entries into a new array. A count of zero stores an empty array.
    ''' Saving again under the same key replaces what was kept.
    ''' </summary>
    Public Overrides Sub SaveResults(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByVal nNumItems As Integer, ByVal atResults() As TypeResult)
        Dim atKept(nNumItems - 1) As TypeResult
        Array.Copy(atResults, atKept, nNumItems)
        mcolItems(CInt(nPeriodicity) & "|" & nCompression & "|" & sItem) = atKept
    End Sub

    ''' <summary>
    ''' A key never saved gives an empty array and 0 rather than Nothing, so callers can loop over
    ''' the result as it comes.
    ''' </summary>
    Public Overrides Function LoadResults(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByRef atResults() As TypeResult) As Integer
        If Not mcolItems.TryGetValue(CInt(nPeriodicity) & "|" & nCompression & "|" & sItem, atResults) Then atResults = New TypeResult() {}
        Return atResults.Length
    End Function

End Class
