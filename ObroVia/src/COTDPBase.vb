Option Strict Off
Option Explicit On

''' <summary>
''' Base of the program's own price series (OTVotingEngine2009.CDP): bars by record with their
''' dates and trading sessions (the members of CNSDPBase), and here the writing side (identity,
''' bars, cached calculations, copies) and the IOTDP face through which other parts and COM clients
''' use a series.
''' </summary>
Public MustInherit Class COTDPBase
    Inherits CNSDPBase
    Implements IOTDP

    ''' <summary>
    ''' Fills in the series' identity, time frame, trade period, manager and attached data.
    ''' IOTDP_Initialize below calls it with the COT and seasonality arguments typed as interfaces.
    ''' Under Option Strict Off those convert implicitly to CCOTCommodityDataBase and
    ''' CSeasonalityBase, so an interface caller must pass objects of those classes or Nothing, or
    ''' the call throws InvalidCastException.
    ''' </summary>
    Public MustOverride Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
        ByVal dTickSize As Double, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oTradePeriod As INSTradePeriodPC, _
        ByVal oDPMgr As IOTDPMgr, ByVal oCOTCmdtyData As CCOTCommodityDataBase, ByVal oSeasonalityData As CSeasonalityBase)
    ''' <summary>
    ''' Members declared here with an Implements clause answer IOTDP directly, so the derived
    ''' class's override serves class callers and interface callers alike. Only the members
    ''' inherited from CNSDPBase, which does not implement IOTDP, need the private members in the
    ''' region below.
    ''' </summary>
    Public MustOverride Sub SetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTDP.SetSymbol
    Public MustOverride Function GetSymbolObject() As INSSymbol Implements IOTDP.GetSymbolObject
    Public MustOverride Function GetDPMgr() As IOTDPMgr
    Public MustOverride Property InitialSize() As Integer Implements IOTDP.InitialSize
    ''' <summary>
    ''' True when the bars changed since the series was loaded.
    ''' </summary>
    Public MustOverride ReadOnly Property Dirty() As Boolean Implements IOTDP.Dirty
    ''' <summary>
    ''' False when nearly all bars are flat (open = high = low = close), i.e. close-only data.
    ''' </summary>
    Public MustOverride ReadOnly Property OHLC() As Boolean

    ''' <summary>
    ''' Each call supplies one value for every parallel bar array, plus the record's TBO, so the
    ''' arrays stay aligned on one index.
    ''' </summary>
    Public MustOverride Sub AddBar(ByVal dDate As Date, ByVal lTBO As Integer, ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, _
        ByVal fClose As Single, ByVal fVolume As Single, ByVal fOpenInt As Single, ByVal bLastBar As Boolean) Implements IOTDP.AddBar
    ''' <summary>
    ''' Replaces the bar arrays in one call. The arrays share one index, so entry i of each
    ''' describes bar i. lNumRec tells how many entries are bars, and, by the rule of the base
    ''' accessors, the arrays may be longer than that.
    ''' </summary>
    Public MustOverride Sub SetPriceArr(ByVal lNumRec As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, _
        ByRef afClose() As Single, ByRef afVolume() As Single, ByRef adDate() As Date, ByRef afOpenInt() As Single) Implements IOTDP.SetPriceArr
    ''' <summary>
    ''' The TBO array follows the same index as the price arrays, so it must match them record for
    ''' record.
    ''' </summary>
    Public MustOverride Sub SetArrTBO(ByRef alTBO() As Integer) Implements IOTDP.SetArrTBO
    Public MustOverride Sub SetNumRec(ByVal lNumRec As Integer) Implements IOTDP.SetNumRec
    Public MustOverride Sub SetPrice(ByVal nRec As Integer, ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, ByVal fClose As Single, ByVal fVolume As Single, ByVal fOpenInt As Single) Implements IOTDP.SetPrice
    Public MustOverride Sub SetDate(ByVal nRec As Integer, ByRef dDate As Date) Implements IOTDP.SetDate
    ''' <summary>
    ''' Validates and cleans the bars from lStartRec and runs the cached calculations again.
    ''' </summary>
    Public MustOverride Sub ProcessDP(ByVal bCalcTBO As Boolean, ByVal bValidate As Boolean, ByVal lStartRec As Integer, ByVal bTraceData As Boolean)
    Public MustOverride Sub AdjustDPDataWithPriceModifier(ByVal fPriceModifier As Single)
    Public MustOverride Function ReduceDataByEndDate(ByVal dEndDate As Date) As Boolean
    Public MustOverride Function ReduceDataByStartDate(ByVal dStartDate As Date) As Boolean
    ''' <summary>
    ''' Both overloads implement the one overloaded IOTDP.Copy; VB pairs each with the interface
    ''' member of the same signature.
    ''' </summary>
    Public MustOverride Function Copy() As IOTDP Implements IOTDP.Copy
    Public MustOverride Function Copy(ByVal nNumRec As Integer) As IOTDP Implements IOTDP.Copy

    Public MustOverride Function ConvertDateToTBO(ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer Implements IOTDP.ConvertDateToTBO
    Public MustOverride Function ConvertTBOToDate(ByVal lTBO As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date Implements IOTDP.ConvertTBOToDate
    Public MustOverride Function GetPivotPointForDate(ByVal dMarketDate As Date, ByVal nPivotPointType As enuPivotPointType) As Integer Implements IOTDP.GetPivotPointForDate

    ''' <summary>
    ''' These take the class type. The IOTDP forms below pass INSCalculations through an implicit
    ''' conversion, so only objects of CCalculationsBase, or Nothing, reach here from interface
    ''' callers.
    ''' </summary>
    Public MustOverride Sub AddCalculation(ByVal oCalculation As CCalculationsBase)
    Public MustOverride Sub RemoveCalculation(ByVal oCalculation As CCalculationsBase)
    Public MustOverride Sub RemoveCalculations(ByVal bIncludeNative As Boolean) Implements IOTDP.RemoveCalculations
    Public MustOverride Sub UpdateCalculations(ByVal lStartRec As Integer) Implements IOTDP.UpdateCalculations
    Public MustOverride Function CalculationExist(ByVal sIdentifier As String) As Boolean Implements IOTDP.CalculationExist
    Public MustOverride Function GetCalculation(ByVal sIdentifier As String) As CCalculationsBase
    ''' <summary>
    ''' The cached calculation of a type, term and parameters, made on the first request.
    ''' </summary>
    Public MustOverride Function GetDPCalculation(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, ByRef afParam() As Single) As CCalculationsBase

    Public MustOverride Sub UpdateCOTData(ByVal oCOTData As CCOTCommodityDataBase)
    Public MustOverride Function SeasonalityData() As CSeasonalityBase

#Region "IOTDP members answered by the members above and those of CNSDPBase"

    ''' <summary>
    ''' Private members with an Implements clause are reachable only through an IOTDP reference.
    ''' Each passes straight to the matching public member, so overriding that member in the derived
    ''' class changes both views at once.
    ''' </summary>
    Private Sub IOTDP_Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
        ByVal dTickSize As Double, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oTradePeriod As INSTradePeriodPC, _
        ByVal oDPMgr As IOTDPMgr, ByVal oCOTCmdtyData As IOTCOTCommodityData, ByVal oSeasonalityData As IOTSeasonalityData) Implements IOTDP.Initialize
        Initialize(sSymbol, sCountry, sExchange, nSymbolType, dTickSize, nPeriodicity, nCompression, oTradePeriod, oDPMgr, oCOTCmdtyData, oSeasonalityData)
    End Sub

    ''' <summary>
    ''' Identity and time frame come from the CNSDPBase members, so the interface reports the same
    ''' values the derived class gives.
    ''' </summary>
    Private ReadOnly Property IOTDP_Symbol() As String Implements IOTDP.Symbol
        Get
            Return Symbol
        End Get
    End Property

    Private ReadOnly Property IOTDP_Country() As String Implements IOTDP.Country
        Get
            Return Country
        End Get
    End Property

    Private ReadOnly Property IOTDP_Exchange() As String Implements IOTDP.Exchange
        Get
            Return Exchange
        End Get
    End Property

    Private ReadOnly Property IOTDP_SymbolType() As enuSymbolType Implements IOTDP.SymbolType
        Get
            Return SymbolType
        End Get
    End Property

    Private ReadOnly Property IOTDP_Periodicity() As enuPeriodicity Implements IOTDP.Periodicity
        Get
            Return Periodicity
        End Get
    End Property

    Private ReadOnly Property IOTDP_Compression() As Short Implements IOTDP.Compression
        Get
            Return Compression
        End Get
    End Property

    Private ReadOnly Property IOTDP_TickSize() As Double Implements IOTDP.TickSize
        Get
            Return TickSize
        End Get
    End Property

    Private ReadOnly Property IOTDP_TradePeriodPC() As INSTradePeriodPC Implements IOTDP.TradePeriodPC
        Get
            Return TradePeriodPC
        End Get
    End Property

    ''' <summary>
    ''' NumRec counts the bars. The arrays below may be longer, and their entries past NumRec are
    ''' spare capacity, not bars.
    ''' </summary>
    Private ReadOnly Property IOTDP_NumRec() As Integer Implements IOTDP.NumRec
        Get
            Return NumRec
        End Get
    End Property

    ''' <summary>
    ''' CNSDPBase declares these array accessors as functions, while IOTDP asks for read-only
    ''' properties; these getters join the two.
    ''' </summary>
    Private ReadOnly Property IOTDP_ArrOpen() As Single() Implements IOTDP.ArrOpen
        Get
            Return ArrOpen()
        End Get
    End Property

    Private ReadOnly Property IOTDP_ArrHigh() As Single() Implements IOTDP.ArrHigh
        Get
            Return ArrHigh()
        End Get
    End Property

    Private ReadOnly Property IOTDP_ArrLow() As Single() Implements IOTDP.ArrLow
        Get
            Return ArrLow()
        End Get
    End Property

    Private ReadOnly Property IOTDP_ArrClose() As Single() Implements IOTDP.ArrClose
        Get
            Return ArrClose()
        End Get
    End Property

    Private ReadOnly Property IOTDP_ArrVolume() As Single() Implements IOTDP.ArrVolume
        Get
            Return ArrVolume()
        End Get
    End Property

    Private ReadOnly Property IOTDP_ArrDate() As Date() Implements IOTDP.ArrDate
        Get
            Return ArrDate()
        End Get
    End Property

    ''' <summary>
    ''' ArrTBO and ArrOpenInt are properties in CNSDPBase as well, so they are read without the call
    ''' parentheses used for the arrays above.
    ''' </summary>
    Private ReadOnly Property IOTDP_ArrTBO() As Integer() Implements IOTDP.ArrTBO
        Get
            Return ArrTBO
        End Get
    End Property

    Private ReadOnly Property IOTDP_ArrOpenInt() As Single() Implements IOTDP.ArrOpenInt
        Get
            Return ArrOpenInt
        End Get
    End Property

    ''' <summary>
    ''' The interface names the index lRec and the base names it nRec; both are the same record
    ''' position.
    ''' </summary>
    Private ReadOnly Property IOTDP_Open(ByVal lRec As Integer) As Single Implements IOTDP.Open
        Get
            Return Open(lRec)
        End Get
    End Property

    Private ReadOnly Property IOTDP_High(ByVal lRec As Integer) As Single Implements IOTDP.High
        Get
            Return High(lRec)
        End Get
    End Property

    Private ReadOnly Property IOTDP_Low(ByVal lRec As Integer) As Single Implements IOTDP.Low
        Get
            Return Low(lRec)
        End Get
    End Property

    Private ReadOnly Property IOTDP_Close(ByVal lRec As Integer) As Single Implements IOTDP.Close
        Get
            Return Close(lRec)
        End Get
    End Property

    Private ReadOnly Property IOTDP_Volume(ByVal lRec As Integer) As Single Implements IOTDP.Volume
        Get
            Return Volume(lRec)
        End Get
    End Property

    Private ReadOnly Property IOTDP_OpenInt(ByVal lRec As Integer) As Single Implements IOTDP.OpenInt
        Get
            Return OpenInt(lRec)
        End Get
    End Property

    Private ReadOnly Property IOTDP_Date(ByVal lRec As Integer) As Date Implements IOTDP.Date
        Get
            Return [Date](lRec)
        End Get
    End Property

    ''' <summary>
    ''' This property can be read and written. Setting TBO through the interface writes into the
    ''' series through the base's settable TBO property.
    ''' </summary>
    Private Property IOTDP_TBO(ByVal lRec As Integer) As Integer Implements IOTDP.TBO
        Get
            Return TBO(lRec)
        End Get
        Set(ByVal Value As Integer)
            TBO(lRec) = Value
        End Set
    End Property

    ''' <summary>
    ''' Also read and write; the profit data object is passed unchanged in both directions.
    ''' </summary>
    Private Property IOTDP_ProfitData() As IProfitData Implements IOTDP.ProfitData
        Get
            Return ProfitData
        End Get
        Set(ByVal Value As IProfitData)
            ProfitData = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns what the base returns, including -1 for a date before the first bar, so interface
    ''' callers must check for it before indexing the arrays.
    ''' </summary>
    Private Function IOTDP_FindRecordByDate(ByVal dDate As Date) As Integer Implements IOTDP.FindRecordByDate
        Return FindRecordByDate(dDate)
    End Function

    Private Function IOTDP_FindRecordByTBO(ByVal lTBO As Integer) As Integer Implements IOTDP.FindRecordByTBO
        Return FindRecordByTBO(lTBO)
    End Function

    ''' <summary>
    ''' The INSCalculations argument is converted implicitly to CCalculationsBase under Option
    ''' Strict Off. An object of another class throws InvalidCastException here, while Nothing
    ''' passes through.
    ''' </summary>
    Private Sub IOTDP_AddCalculation(ByVal oCalculations As INSCalculations) Implements IOTDP.AddCalculation
        AddCalculation(oCalculations)
    End Sub

    Private Sub IOTDP_RemoveCalculation(ByVal oCalculations As INSCalculations) Implements IOTDP.RemoveCalculation
        RemoveCalculation(oCalculations)
    End Sub

    Private Function IOTDP_GetCalculation(ByVal sIdentifier As String) As INSCalculations Implements IOTDP.GetCalculation
        Return GetCalculation(sIdentifier)
    End Function

    ''' <summary>
    ''' GetDPCalculation builds the calculation on its first request, so a call through the
    ''' interface can also create and cache one. afParam is passed on ByRef, so the class method
    ''' sees the caller's own array.
    ''' </summary>
    Private Function IOTDP_GetDPCalculation(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, ByRef afParam() As Single) As INSCalculations Implements IOTDP.GetDPCalculation
        Return GetDPCalculation(nType, nTerm, afParam)
    End Function

    ''' <summary>
    ''' The CNSDPBase returned is converted to IOTDP. A COTDPBase passes, as does Nothing when there
    ''' is no such series; a series that does not implement IOTDP would throw InvalidCastException.
    ''' </summary>
    Private Function IOTDP_GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTDP.GetDP
        Return GetDP(nType, nPeriodicity, nCompression)
    End Function

    ''' <summary>
    ''' The result goes through the same conversion as in GetDP, for a symbol named by its identity
    ''' instead of by a confirmation type.
    ''' </summary>
    Private Function IOTDP_GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
        ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTDP.GetDPEx
        Return GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
    End Function

#End Region

End Class
