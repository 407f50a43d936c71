Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Hands out the program's trade periods (CTradePeriod), one per symbol, country, exchange,
''' periodicity, compression and time zone, made on first request and shared after.
''' </summary>
Public Class CTradePeriodMgr
    Implements ITradePeriodMgr

    Private ReadOnly mcolTradePeriods As New Dictionary(Of String, INSTradePeriodPC)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' The sessions of no particular symbol, in exchange time.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC Implements ITradePeriodMgr.Item
        Get
            Return GetReference("", "", "", nPeriodicity, nCompression, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The sessions never change, so oNotify is never called back and is not kept.
    ''' </summary>
    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nTimeZone As enuNSTimeZone, ByVal oNotify As Object) As INSTradePeriodPC Implements ITradePeriodMgr.GetReference
        Dim sKey As String = String.Join("|", sSymbol, sCountry, sExchange, CInt(nPeriodicity), nCompression, CInt(nTimeZone))
        Dim oTradePeriod As INSTradePeriodPC = Nothing

        SyncLock mcolTradePeriods
            If Not mcolTradePeriods.TryGetValue(sKey, oTradePeriod) Then
                oTradePeriod = New CTradePeriod(sSymbol, sCountry, sExchange, nPeriodicity, nCompression, nTimeZone)
                mcolTradePeriods.Add(sKey, oTradePeriod)
            End If
        End SyncLock
        Return oTradePeriod
    End Function

End Class
