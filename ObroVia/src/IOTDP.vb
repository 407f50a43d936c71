' Holds one symbol's price series at one periodicity and compression. The series is stored as
' open, high, low, close, volume, open-interest, date and TBO values addressed by record, plus
' named calculation objects that UpdateCalculations refreshes from a start record. Initialize
' wires in the trade-period calendar, the data manager, and the COT and seasonality objects.
' AddBar, SetPriceArr and the Set* methods fill the series, and GetDP/GetDPEx reach related series
' at other settings.
Imports dao
Imports System.Runtime.InteropServices

<Guid("65C47EA5-84CD-4773-8E55-B6041CED2DD7")>
Public Interface IOTDP
    Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
    ByVal dTickSize As Double, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oTradePeriod As INSTradePeriodPC, _
    ByVal oDPMgr As IOTDPMgr, ByVal oCOTCmdtyData As IOTCOTCommodityData, ByVal oSeasonalityData As IOTSeasonalityData)
    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property SymbolType() As enuSymbolType
    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ReadOnly Property TickSize() As Double
    Property InitialSize() As Integer
    ReadOnly Property TradePeriodPC() As INSTradePeriodPC
    ReadOnly Property NumRec() As Integer
    ''' <summary>
    ''' The Arr* properties hand out whole arrays, while the indexed properties below read one
    ''' record at a time.
    ''' </summary>
    ReadOnly Property ArrOpen() As Single()
    ReadOnly Property ArrHigh() As Single()
    ReadOnly Property ArrLow() As Single()
    ReadOnly Property ArrClose() As Single()
    ReadOnly Property ArrVolume() As Single()
    ReadOnly Property ArrDate() As Date()
    ReadOnly Property ArrTBO() As Integer()
    ReadOnly Property ArrOpenInt() As Single()
    ''' <summary>
    ''' Open is the Default property, so oDP(5) reads as oDP.Open(5).
    ''' </summary>
    Default ReadOnly Property Open(ByVal lRec As Integer) As Single
    ReadOnly Property High(ByVal lRec As Integer) As Single
    ReadOnly Property Low(ByVal lRec As Integer) As Single
    ReadOnly Property Close(ByVal lRec As Integer) As Single
    ReadOnly Property Volume(ByVal lRec As Integer) As Single
    ''' <summary>
    ''' Date is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    ReadOnly Property [Date](ByVal lRec As Integer) As Date
    ''' <summary>
    ''' TBO is the only indexed property here with a setter.
    ''' </summary>
    Property TBO(ByVal lRec As Integer) As Integer
    ReadOnly Property OpenInt(ByVal lRec As Integer) As Single
    Property ProfitData() As IProfitData
    'True if contains custom calculations
    ReadOnly Property Dirty() As Boolean
    ''' <summary>
    ''' These look up records by date or by TBO. ConvertDateToTBO and ConvertTBOToDate take an
    ''' explicit periodicity and compression rather than using the object's own.
    ''' </summary>
    Function FindRecordByDate(ByVal dDate As Date) As Integer
    Function FindRecordByTBO(ByVal lTBO As Integer) As Integer
    Function ConvertDateToTBO(ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
    Function ConvertTBOToDate(ByVal lTBO As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date
    Sub RemoveCalculations(ByVal bIncludeNative As Boolean)
    ''' <summary>
    ''' Calculations are added and removed as INSCalculations objects, and looked up by string
    ''' identifier through CalculationExist and GetCalculation.
    ''' </summary>
    Sub AddCalculation(ByVal oCalculations As INSCalculations)
    Function CalculationExist(ByVal sIdentifier As String) As Boolean
    Function GetCalculation(ByVal sIdentifier As String) As INSCalculations
    Sub RemoveCalculation(ByVal oCalculations As INSCalculations)
    Sub UpdateCalculations(ByVal lStartRec As Integer)  'Update all calculations
    ''' <summary>
    ''' afParam is ByRef, so the call may read or replace the caller's parameter array. nType and
    ''' nTerm pick the calculation.
    ''' </summary>
    Function GetDPCalculation(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, ByRef afParam() As Single) As INSCalculations
    ''' <summary>
    ''' Copy has two overloads, and the second takes a record count nNumRec.
    ''' </summary>
    Function Copy() As IOTDP  'Duplicates the object
    Function Copy(ByVal nNumRec As Integer) As IOTDP
    ''' <summary>
    ''' Each appended bar carries its time both as a Date and as a TBO integer, and carries its
    ''' prices as Single values together with a bLastBar flag.
    ''' </summary>
    Sub AddBar(ByVal dDate As Date, _
         ByVal lTBO As Integer, _
          ByVal fOpen As Single, _
          ByVal fHigh As Single, _
          ByVal fLow As Single, _
          ByVal fClose As Single, _
          ByVal fVolume As Single, ByVal fOpenInt As Single, ByVal bLastBar As Boolean)
    Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP
    Function GetDPEx(ByVal sSymbol As String, _
              ByVal sCountry As String, _
              ByVal sExchange As String, _
              ByVal nSymbolType As enuSymbolType, _
              ByVal nPeriodicity As enuPeriodicity, _
              ByVal nCompression As Short) As IOTDP
    ''Update each DP point
    Sub SetPriceArr(ByVal lNumRec As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, _
        ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, _
        ByRef adDate() As Date, ByRef afOpenInt() As Single)
    ''' <summary>
    ''' The TBO array is supplied separately because SetPriceArr has no TBO argument.
    ''' </summary>
    Sub SetArrTBO(ByRef alTBO() As Integer)
    Sub SetNumRec(ByVal lNumRec As Integer)
    Sub SetPrice(ByVal lNumRec As Integer, ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, ByVal fClose As Single, ByVal fVolume As Single, ByVal fOpenInt As Single)  'by setting
    Sub SetDate(ByVal lNumRec As Integer, ByRef dDate As Date)

    ''' <summary>
    ''' IOTDPMgr.GetSymbolObject offers the same lookup from a manager when given an IOTDP.
    ''' </summary>
    Function GetSymbolObject() As INSSymbol
    Sub SetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Function GetPivotPointForDate(ByVal dMarketDate As Date, ByVal nPivotPointType As enuPivotPointType) As Integer

End Interface
