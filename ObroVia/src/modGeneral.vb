Option Strict Off
Option Explicit On

''' <summary>
''' Helpers that data parts share.
''' </summary>
Public Module modGeneral

    ''' <summary>
    ''' The symbol the program's own data service knows a symbol by. That service uses the
    ''' program's symbology, so the symbol is passed on as it is, without surrounding blanks.
    ''' </summary>
    Public Function VendorSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return Trim(sSymbol)
    End Function

End Module
