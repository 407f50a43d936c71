Imports System.Runtime.InteropServices

''' <summary>
''' The Guid is the COM identity of this interface. Changing it, or reordering or removing members,
''' breaks components built against the current layout.
''' </summary>
<Guid("8B8E1998-B06C-4579-B76C-A59B07C08D99")>
Public Interface INSSymbol
    Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Function GetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As INSSymbol
    Sub Dispose()
    ''' <summary>
    ''' Pair each BeginUpdate with an EndUpdate.
    ''' </summary>
    Sub BeginUpdate()
    Sub EndUpdate()

    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property MainExchange() As String
    ReadOnly Property BrokerRoute() As String
    ReadOnly Property SymbolType() As enuSymbolType

    ReadOnly Property TickSize() As Double
    ReadOnly Property Commodity() As String
    ReadOnly Property PriceFactor() As Double  ' Multiply the price times by this factor to convert them to an equala the flat price.For equity is equal to 1; for bonds is different
    ReadOnly Property Margin() As Double
    ''' <summary>
    ''' This is Single, unlike the other price fields, so it holds only about seven significant
    ''' digits.
    ''' </summary>
    ReadOnly Property TypicalPrice() As Single  'Aproximate price of the symbol at some moment in time.
    ReadOnly Property FirstNoticeDate() As Date
    ReadOnly Property Pip() As Double
    ReadOnly Property Spread() As Double  'Basespread (4), usually it is the minimun bid/ask diff
    ReadOnly Property Leverage() As Double
    ReadOnly Property GlobalCurrencyIndicator() As enuGlobalCurrencyIndicator
    ReadOnly Property CurrencyRate() As Double  ' The value of the currency at some time in time

    ''' <summary>
    ''' Call FieldExists before the typed getters when a field may be absent for this symbol.
    ''' </summary>
    Function FieldExists(ByVal sField As String, ByVal nType As enuFieldType) As Boolean

    Function GetString(ByVal sField As String) As String
    Sub SetString(ByVal sField As String, ByVal sValue As String)

    Function GetLong(ByVal sField As String) As Integer
    Sub SetLong(ByVal sField As String, ByVal lValue As Integer)

    Function GetDouble(ByVal sField As String) As Double
    Sub SetDouble(ByVal sField As String, ByVal dValue As Double)

    Function GetDate(ByVal sField As String, ByVal bConfirm As Boolean) As Date
    Sub SetDate(ByVal sField As String, ByVal bConfirm As Boolean, ByVal dValue As Date)

    Function GetBoolean(ByVal sField As String) As Boolean
    Sub SetBoolean(ByVal sField As String, ByVal bValue As Boolean)

    Function SymbolExistsInFL(ByVal sSymbol As String, ByVal bAdd As Boolean) As Boolean

    ''' <summary>
    ''' tDPSymbol is ByRef, so the call can overwrite the caller's symbol record.
    ''' </summary>
    Function GetConfirmSymbol(ByVal sSymbol As String, _
     ByVal sCountry As String, _
    ByVal sExchange As String, _
    ByVal nSymbolType As enuSymbolType, _
    ByRef tDPSymbol As tSymbol, _
    ByVal bAddd As Boolean) As INSSymbol

End Interface
