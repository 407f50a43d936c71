''' <summary>
''' Symbol helpers of the data feed.
''' </summary>
Public Module modGeneral

    ''' <summary>
    ''' The symbol the OmniData servers know a symbol by, translated through the vendor symbol table
    ''' under the feed's own vendor name.
    ''' </summary>
    Public Function VendorSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        If moTranslation Is Nothing Then InitializeGlobals(False, True)
        Return moTranslation.VendorSymbol(-1, INDEXTRANSLATIONID, Trim(sSymbol), sCountry, sExchange, nSymbolType)
    End Function

End Module
