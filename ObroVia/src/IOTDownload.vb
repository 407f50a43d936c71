' Contract for a history and quote download source. Initialize receives credentials and retry
' limits, Connect and Disconnect manage the session, and GetHistory and GetQuote fill ByRef
' arrays. Progress is exposed through StatusMessage and PercentDone.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("78EAD2E6-B93F-4391-A7EE-29AA5959CA5E")>
Public Interface IOTDownload


    Sub Initialize(ByVal sUser As String, ByVal sPassword As String, ByVal nTimeOut As Short,
        ByVal nReTries As Short, ByVal nLoginRetries As Short)

    Function Connect() As Boolean

    Sub Disconnect()

    ''' <summary>
    ''' nNumRecs is a Short, so a single call can report at most 32,767 records. The price arrays
    ''' are ByRef, so the callee can size them.
    ''' </summary>
    Function GetHistory(ByVal sOTSymbol As String, ByVal sOTExchange As String, _
    ByVal nSymbolType As enuSymbolType, _
    ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Short, ByRef adArrDate() As Date, _
    ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, ByRef afArrLow() As Single, _
    ByRef afArrClose() As Single, ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean


    ''' <summary>
    ''' Quotes for nNumSymbols symbols are requested in one call. abArrSuccess carries a per-symbol
    ''' flag next to the price arrays, and the Boolean result is separate from those flags.
    ''' </summary>
    Function GetQuote(ByVal nNumSymbols As Short, ByRef asArrOTSymbol() As String, ByRef asArrOTExchange() As String, _
            ByRef anArrOTSymbolType() As enuSymbolType, ByVal dQuoteDate As Date, ByRef abArrSuccess() As Boolean, _
            ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, ByRef afArrLow() As Single, _
            ByRef afArrClose() As Single, ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean

    ReadOnly Property Connected() As Boolean

    ReadOnly Property VendorName() As String

    ReadOnly Property QuotesSeperate() As Boolean

    Function VendorSymbol(ByVal sOTSymbol As String, ByVal sOTExchange As String, ByVal nSymbolType As enuSymbolType) As String

    ''' <summary>
    ''' What the download last did or failed with; empty when it finished.
    ''' </summary>
    ReadOnly Property StatusMessage() As String

    ReadOnly Property PercentDone() As Short

End Interface
