Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' One posted correction of the data service: the bars of this symbol and periodicity from Date on
''' were corrected and are to be loaded again.
''' </summary>
Public Class CDataCorrection

    Public ReadOnly Symbol As String
    Public ReadOnly Exchange As String
    Public ReadOnly SymbolType As enuSymbolType
    Public ReadOnly Country As String
    Public ReadOnly Periodicity As enuPeriodicity
    Public ReadOnly [Date] As Date

    Public Sub New(ByVal sSymbol As String, ByVal sExchange As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal nPeriodicity As Short, ByVal dDate As Date)
        Symbol = sSymbol
        Exchange = sExchange
        SymbolType = nSymbolType
        Country = sCountry
        Periodicity = nPeriodicity
        [Date] = dDate
    End Sub

End Class
