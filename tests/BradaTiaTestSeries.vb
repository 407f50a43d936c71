Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' A price series of given bar dates for the BradaTia tests, with the program's own daily or
''' weekly trade period.
''' </summary>
Friend Class TestSeries
    Inherits OTVotingEngine2009.CDP

    Private ReadOnly madDates() As Date
    Private ReadOnly mnPeriodicity As enuPeriodicity
    Private ReadOnly moTradePeriod As INSTradePeriodPC

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal adDates() As Date)
        mnPeriodicity = nPeriodicity
        madDates = adDates
        moTradePeriod = BradaTia.goTradePeriodMgr.GetReference("TEST", "US", "", nPeriodicity, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
    End Sub

    Public Overrides ReadOnly Property [Date](ByVal nRec As Integer) As Date
        Get
            Return madDates(nRec)
        End Get
    End Property

    Public Overrides ReadOnly Property TradePeriodPC() As INSTradePeriodPC
        Get
            Return moTradePeriod
        End Get
    End Property

    Public Overrides ReadOnly Property NumRec() As Integer
        Get
            Return madDates.Length
        End Get
    End Property

    ''' <summary>
    ''' The last bar at or before dDate, or -1.
    ''' </summary>
    Public Overrides Function FindRecordByDate(ByVal dDate As Date) As Integer
        Return Array.FindLastIndex(madDates, Function(d) d <= dDate)
    End Function

    Public Overrides ReadOnly Property Periodicity() As enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property

    Public Overrides ReadOnly Property Compression() As Short
        Get
            Return 1
        End Get
    End Property

    Public Overrides ReadOnly Property Symbol() As String
        Get
            Return "TEST"
        End Get
    End Property

    Public Overrides ReadOnly Property Country() As String
        Get
            Return "US"
        End Get
    End Property

    Public Overrides ReadOnly Property Exchange() As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property SymbolType() As enuSymbolType
        Get
            Return enuSymbolType.enuSymbolTypeStock
        End Get
    End Property

    Public Overrides Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        Throw New NotImplementedException()
    End Function

    Public Overrides Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        Throw New NotImplementedException()
    End Function

End Class
