Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Gives the trading sessions of a periodicity and compression, generally or for a symbol.
''' </summary>
<Guid(ITradePeriodMgr_GUID)> _
Public Interface ITradePeriodMgr

    Default ReadOnly Property Item(ByVal nPeriodicity As ObroVia.enuPeriodicity, ByVal nCompression As Short) As ObroVia.INSTradePeriodPC
    Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As ObroVia.enuPeriodicity, ByVal nCompression As Short, ByVal nTimeZone As ObroVia.enuNSTimeZone, ByVal oNotify As Object) As ObroVia.INSTradePeriodPC

End Interface
