''' <summary>
''' The kinds of data file a quote-file download asks for.
''' </summary>
Public Module modNSDataStorage

    Public Enum enuFileType As Byte
        enuQuotes = 0
        enuFundamentals = 1
    End Enum

End Module
