' Declares the data hub. Listeners register either globally with AddNotify or per symbol with
' Notify, and bar and tick listeners have separate methods. The same symbol identity (symbol,
' country, exchange, type) is used throughout, with periodicity and compression added where bars
' are requested. Data objects are fetched with GetDataObject and released with FreeDataObject.
' Real-time field reads return a Double with the timestamp written ByRef.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("25812BEB-F28F-484B-8507-A71F6813FD14")> _
Public Interface IDataManager

    Inherits IDisposable

#Region "Methods"

    ''' <summary>
    ''' The Add/Remove pair takes only the listener. The Notify/UnNotify pair also takes the symbol
    ''' identity, so each registration must be undone through its matching method.
    ''' </summary>
    Sub AddNotify(ByVal oDataNotify As IOTDataNotify)

    Sub AddNotifyTicks(ByVal oDataNotify As IOTDataNotifyTicks)

    Sub RemoveNotify(ByVal oDataNotify As IOTDataNotify)

    Sub RemoveNotifyTicks(ByVal oDataNotify As IOTDataNotifyTicks)

    ''' <summary>
    ''' Bar listeners use Notify and UnNotify. Tick listeners use NotifyTicks and UnNotifyTicks.
    ''' </summary>
    Sub Notify(ByVal sSymbol As String, _
               ByVal sCountry As String, _
               ByVal sExchange As String, _
               ByVal nSymbolType As enuSymbolType, _
               ByVal oDataNotify As IOTDataNotify)

    Sub NotifyTicks(ByVal sSymbol As String, _
                    ByVal sCountry As String, _
                    ByVal sExchange As String, _
                    ByVal nSymbolType As enuSymbolType, _
                    ByVal oDataNotify As IOTDataNotifyTicks)

    Sub UnNotify(ByVal sSymbol As String, _
                 ByVal sCountry As String, _
                 ByVal sExchange As String, _
                 ByVal nSymbolType As enuSymbolType, _
                 ByVal oDataNotify As IOTDataNotify)

    Sub UnNotifyTicks(ByVal sSymbol As String, _
                      ByVal sCountry As String, _
                      ByVal sExchange As String, _
                      ByVal nSymbolType As enuSymbolType, _
                      ByVal oDataNotify As IOTDataNotifyTicks)

    ''' <summary>
    ''' Bar data is identified by symbol, periodicity and compression together.
    ''' </summary>
    Function GetDP(ByVal sSymbol As String, _
                   ByVal sCountry As String, _
                   ByVal sExchange As String, _
                   ByVal nSymbolType As enuSymbolType, _
                   ByVal nPeriodicity As enuPeriodicity, _
                   ByVal nCompression As Short) As CNSDPBase

    Function ContainsDataObject(ByVal sSymbol As String, _
                                ByVal sCountry As String, _
                                ByVal sExchange As String, _
                                ByVal nSymbolType As enuSymbolType) As Boolean

    ''' <summary>
    ''' Pairs with FreeDataObject, which takes the same four symbol parts.
    ''' </summary>
    Function GetDataObject(ByVal sSymbol As String, _
                           ByVal sCountry As String, _
                           ByVal sExchange As String, _
                           ByVal nSymbolType As enuSymbolType) As IOTRTData

    Sub FreeDataObject(ByVal sSymbol As String, _
                       ByVal sCountry As String, _
                       ByVal sExchange As String, _
                       ByVal nSymbolType As enuSymbolType)

    ''' <summary>
    ''' The value is returned as a Double and its timestamp comes back through the ByRef dTimeStamp.
    ''' </summary>
    Function GetRTFieldValue(ByVal sSymbol As String, _
                             ByVal sCountry As String, _
                             ByVal sExchange As String, _
                             ByVal nSymbolType As enuSymbolType, _
                             ByVal nRTField As enuField, _
                             ByVal bRealTime As Boolean, _
                             ByRef dTimeStamp As Date) As Double

    ''' <summary>
    ''' Takes an IOTRTData already in hand instead of the symbol parts, and otherwise matches
    ''' GetRTFieldValue.
    ''' </summary>
    Function GetRTFieldValueEx(ByVal oRTData As IOTRTData, _
                               ByVal nRTField As enuField, _
                               ByVal bRealTime As Boolean, _
                               ByRef dTimeStamp As Date) As Double


    ''' <summary>
    ''' Every result comes back ByRef: the last record number, its date and its close.
    ''' </summary>
    Sub GetLastBarInfo(ByVal oDP As CNSDPBase, _
                       ByRef nEndRec As Integer, _
                       ByRef dEndDate As Date, _
                       ByRef dLastClose As Double)

    ''' <summary>
    ''' All three tSymbol arguments are ByRef. The result is written to tSymbolResolved, and the
    ''' Boolean return reports the outcome.
    ''' </summary>
    Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, _
                           ByRef tRefSymbol As tSymbol, _
                           ByRef tSymbolResolved As tSymbol) As Boolean

#End Region

End Interface
