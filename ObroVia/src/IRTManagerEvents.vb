Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("27EF1C43-86EC-44AE-A8DA-EEDFFFAD49A5")>
Public Interface IRTManagerEvents
#Region "Enumerations"
#End Region

#Region "Methods"

    ''' <summary>
    ''' Logon and disconnect report an enuErrorCode. OnConnect has no parameters.
    ''' </summary>
    Sub OnLogon(ByVal nErrCode As enuErrorCode)

    Sub OnDisconnect(ByVal nErrCode As enuErrorCode)

    Sub OnConnect()

    ''' <summary>
    ''' lSymbolHandle identifies the symbol here and in the data events. OnServerCorrection uses
    ''' the full symbol key instead.
    ''' </summary>
    Sub OnSymbolError(ByVal lSymbolHandle As Integer, ByVal nErrCode As enuErrorCode)

    Sub OnStatusMessage(ByVal sMessage As String)

    Sub OnUserMessage(ByVal sMessage As String)

    Sub OnError(ByVal nErrCode As enuErrorCode, ByVal sErrDesc As String, ByVal sSource As String)

    'Sometimes the quotes module can get caught up in a loop and not return. This allows notification and kicks
    'off a thread in the RTManager to watchdog the quotes module. If 30 seconds goes by without an update
    'it checks to make sure nothing has changed.
    Sub OnTimeSinceLastUpdate(ByVal nNumSeconds As Integer)

    ''' <summary>
    ''' Bars arrive as parallel arrays, with date, open, high, low, close, volume and open
    ''' interest at the same index. nNumRecs gives the count.
    ''' </summary>
    Sub OnDataChange(ByVal lSymbolHandle As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumRecs As Integer, ByVal adDateTime() As Date, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal afOpenInt() As Single, ByVal bEndOfData As Boolean, ByVal bCorrection As Boolean)

    ''' <summary>
    ''' anFields and avValues are paired by index, with nNumFields entries. Values come as
    ''' Object, so each one must be cast.
    ''' </summary>
    Sub OnFieldChange(ByVal lSymbolHandle As Integer, ByVal nNumFields As Short, ByVal anFields() As enuField, ByVal avValues() As Object, ByVal bCorrection As Boolean)

    ''' <summary>
    ''' One array of t_RTFieldChange replaces the paired arrays used by OnFieldChange.
    ''' </summary>
    Sub OnMultiFieldChange(ByVal lSymbolHandle As Integer, ByVal nNumFieldChanges As Integer, ByVal atFieldChanges() As t_RTFieldChange)

    Sub OnServerCorrection(ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

#End Region
End Interface
