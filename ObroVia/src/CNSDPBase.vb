Option Strict Off
Option Explicit On

''' <summary>
''' Base of the price series: one instrument's bars in parallel arrays that share one index, with
''' the symbol's identity and its trade period. The concrete series (OTVotingEngine2009.CDP) holds
''' the data; callers read it through these members.
''' </summary>
Public MustInherit Class CNSDPBase

    ''' <summary>
    ''' Each array accessor returns a copy whose length can exceed NumRec; entries past NumRec are
    ''' spare capacity.
    ''' </summary>
    Public MustOverride Function ArrOpen() As Single()
    Public MustOverride Function ArrHigh() As Single()
    Public MustOverride Function ArrLow() As Single()
    Public MustOverride Function ArrClose() As Single()
    Public MustOverride Function ArrVolume() As Single()
    Public MustOverride Function ArrDate() As Date()
    Public MustOverride ReadOnly Property ArrOpenInt() As Single()
    Public MustOverride ReadOnly Property ArrTBO() As Integer()

    Public MustOverride ReadOnly Property NumRec() As Integer

    Public MustOverride ReadOnly Property Open(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property High(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property Low(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property Close(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property Volume(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property OpenInt(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property [Date](ByVal nRec As Integer) As Date

    ''' <summary>
    ''' The price a signal on bar nRec is filled at: the next bar's open, or the close on the last bar.
    ''' </summary>
    Public Function FillPrice(ByVal nRec As Integer) As Single
        If nRec + 1 < NumRec Then Return Open(nRec + 1)
        Return Close(nRec)
    End Function
    ''' <summary>
    ''' Trade bar offset of a record: its position on the trade period's bar clock.
    ''' </summary>
    Public MustOverride Property TBO(ByVal nRec As Integer) As Integer

    ''' <summary>
    ''' Average true range at nRec; ATR uses 14 periods, ATREx the given number.
    ''' </summary>
    Public MustOverride ReadOnly Property ATR(ByVal nRec As Integer) As Single
    Public MustOverride ReadOnly Property ATREx(ByVal nRec As Integer, ByVal lPeriods As Integer) As Single

    Public MustOverride ReadOnly Property Symbol() As String
    Public MustOverride ReadOnly Property Country() As String
    Public MustOverride ReadOnly Property Exchange() As String
    Public MustOverride ReadOnly Property SymbolType() As enuSymbolType
    Public MustOverride ReadOnly Property Periodicity() As enuPeriodicity
    Public MustOverride ReadOnly Property Compression() As Short
    Public MustOverride ReadOnly Property TickSize() As Double
    Public MustOverride Property ProfitData() As IProfitData
    ''' <summary>
    ''' The Commitments of Traders reports of the symbol, or Nothing.
    ''' </summary>
    Public MustOverride Function COTCmdtyData() As CCOTCommodityDataBase

    Public MustOverride ReadOnly Property TradePeriodPC() As INSTradePeriodPC
    ''' <summary>
    ''' The trade period of this symbol in another time frame.
    ''' </summary>
    Public MustOverride ReadOnly Property TradePeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC

    ''' <summary>
    ''' The record at dDate, or the last one before it; -1 when dDate is before the first bar.
    ''' </summary>
    Public MustOverride Function FindRecordByDate(ByVal dDate As Date) As Integer
    Public MustOverride Function FindRecordByTBO(ByVal lTBO As Integer) As Integer

    ''' <summary>
    ''' The series of a confirming symbol (GetDP) or of any symbol (GetDPEx) in the given time
    ''' frame; Nothing when there is none.
    ''' </summary>
    Public MustOverride Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
    Public MustOverride Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase

End Class
