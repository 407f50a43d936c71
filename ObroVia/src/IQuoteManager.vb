' Quote feed contract. A caller connects with credentials, then subscribes an IQuoteEventsNotify
' listener per symbol and quote service through AdviseSymbol. It removes those subscriptions one
' at a time or all at once for a listener. Connection outcomes have their own OnConnect, OnLogon
' and OnDisconnect events, each carrying a success flag and error text. Quote data is typed by the
' TypeQuote, TypeTSQuote and TypeLevel2Quote structures declared here. The interface inherits
' IDisposable, so an owner is expected to dispose it.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("DCB6A80D-7E97-412F-8785-66D6686E306B")>
Public Interface IQuoteManager

    Inherits IDisposable
#Region "Enumerations"
    ''' <summary>
    ''' Chooses the stream for AdviseSymbol and UnadviseSymbol; the four values parallel the four
    ''' Inc callbacks of IQuoteEventsNotify.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("3AFB5285-EAE1-4E80-A6B4-E0C1AACB15C8")>
    Enum enuQuoteService
        enuLevelOne = 0
        enuLevelTwo = 1
        enuTimeSales = 2
        enuOptions = 3
    End Enum

    <System.Runtime.InteropServices.Guid("03C480F1-2440-4F91-9484-1B259629992B")>
    Enum enuTSType
        enuTSFormat = 0
        enuTSNormal = 1
    End Enum

    <System.Runtime.InteropServices.Guid("EDA03A06-8C55-42CB-A25A-D9F8E5916385")>
    Enum enuMarketSide
        enuBid = 0
        enuAsk = 1
    End Enum


    <System.Runtime.InteropServices.Guid("68250360-CD0C-44EC-9608-09F8C757D6A0")>
    Enum enuPutCall
        enuCall = 0
        enuPut = 1
        enuBoth = 2
    End Enum

#End Region

#Region "Events"
    Delegate Sub OnConnectEventHandler(ByVal bSucceeded As Boolean, ByVal sError As String)
    Event OnConnect As OnConnectEventHandler

    Delegate Sub OnLogonEventHandler(ByVal bSucceeded As Boolean, ByVal sError As String)
    Event OnLogon As OnLogonEventHandler

    Delegate Sub OnDisconnectEventHandler(ByVal bSucceeded As Boolean, ByVal sError As String)
    Event OnDisconnect As OnDisconnectEventHandler


#End Region

#Region "Data Structures"
    ''' <summary>
    ''' Level-one and option quote record in one type; it holds both price and size fields and
    ''' option fields such as strike, put/call, expiry month and year, and open interest.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("4C2F875F-4AE2-419E-A6B3-2D803AFA13B8")>
    Structure TypeQuote
        ''' <summary>
        ''' Strings are marshalled as BSTR and Booleans as VARIANT_BOOL so the structure keeps a
        ''' COM-compatible layout when passed across interop.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSymbol As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sCountry As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sExchange As String
        Dim nSymbolType As enuSymbolType
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sCompany As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sUnderlying As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VariantBool)> Dim bMarginable As Boolean
        Dim dDate As Date
        Dim dLast As Double
        Dim dBid As Double
        Dim dAsk As Double
        Dim nBidSize As Integer
        Dim nAskSize As Integer
        Dim nLastSize As Integer
        Dim nVolume As Integer
        Dim nContractSize As Integer
        Dim nExpMonth As Integer
        Dim nExpYear As Integer
        Dim dPrevClose As Double
        Dim dOpen As Double
        Dim dHigh As Double
        Dim dLow As Double
        Dim dStrikePrice As Double
        Dim nPutCall As enuPutCall
        Dim nOpenInterest As Integer

    End Structure

    ''' <summary>
    ''' Single time-and-sales entry: price, size and time for a symbol on an exchange, tagged with
    ''' an enuTSType value.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("CA6C3B30-6E7C-41E5-94D8-0ACBF2AEBA31")>
    Structure TypeTSQuote
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSymbol As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sExchange As String
        Dim dTime As Date
        Dim dPrice As Double
        Dim nSize As Integer
        Dim nType As enuTSType

    End Structure
    ''' <summary>
    ''' One level 2 entry identified by symbol, sMMID and source, on the bid or ask side given by
    ''' nSide.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("98F772C4-A01B-4667-8D1E-F03FE9D51512")>
    Structure TypeLevel2Quote
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSymbol As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sMMID As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Dim sSource As String
        Dim nSide As enuMarketSide
        Dim dPrice As Double
        Dim nSize As Integer
        Dim dTime As Date
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VariantBool)> Dim bClosed As Boolean

    End Structure

#End Region

#Region "Functions"

    ''' <summary>
    ''' Credentials go in as plain strings; the OnConnect and OnLogon events above are the declared
    ''' channel for a success flag and error text.
    ''' </summary>
    Function Connect(ByVal sUserID As String, ByVal sPassword As String) As Boolean

    Function Disconnect() As Boolean

    ''' <summary>
    ''' UnadviseSymbol takes the identical six arguments, so a caller needs to keep them to undo
    ''' this exact subscription.
    ''' </summary>
    Sub AdviseSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nQuoteService As enuQuoteService, ByVal oNotify As IQuoteEventsNotify)

    Sub UnadviseSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nQuoteService As enuQuoteService, ByVal oNotify As IQuoteEventsNotify)

    ''' <summary>
    ''' Takes only the listener, so it is not limited to one symbol or one service.
    ''' </summary>
    Sub UnadviseAll(ByVal oNotify As IQuoteEventsNotify)
#End Region

#Region "Properties"
    ReadOnly Property Connected() As Boolean

#End Region

End Interface
