Imports Xunit
Imports ObroVia
Imports OTLanguage2009

''' <summary>The script functions of OTLanguage2009 as a script calls them, on a series the test builds.</summary>
Public Class LanguageTests

    ''' <summary>Bars of one symbol, as the script host hands them over in SymbolData.</summary>
    Private Class CSeries
        Inherits CNSDPBase
        Private ReadOnly madDate() As Date, mafOpen(), mafHigh(), mafLow(), mafClose(), mafVolume() As Single
        Public Sub New(ByVal adDate() As Date, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single)
            madDate = adDate : mafHigh = afHigh : mafLow = afLow : mafClose = afClose
            mafOpen = afClose : ReDim mafVolume(afClose.Length - 1)
        End Sub
        Public Overrides Function ArrOpen() As Single()
            Return mafOpen
        End Function
        Public Overrides Function ArrHigh() As Single()
            Return mafHigh
        End Function
        Public Overrides Function ArrLow() As Single()
            Return mafLow
        End Function
        Public Overrides Function ArrClose() As Single()
            Return mafClose
        End Function
        Public Overrides Function ArrVolume() As Single()
            Return mafVolume
        End Function
        Public Overrides Function ArrDate() As Date()
            Return madDate
        End Function
        Public Overrides ReadOnly Property NumRec() As Integer
            Get
                Return madDate.Length
            End Get
        End Property
        Public Overrides ReadOnly Property [Date](ByVal nRec As Integer) As Date
            Get
                Return madDate(nRec)
            End Get
        End Property
        Public Overrides ReadOnly Property Close(ByVal nRec As Integer) As Single
            Get
                Return mafClose(nRec)
            End Get
        End Property
        Public Overrides ReadOnly Property SymbolType() As enuSymbolType
            Get
                Return enuSymbolType.Stocks
            End Get
        End Property
        Public Overrides ReadOnly Property ArrOpenInt() As Single()
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property ArrTBO() As Integer()
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property Open(ByVal nRec As Integer) As Single
            Get
                Return mafOpen(nRec)
            End Get
        End Property
        Public Overrides ReadOnly Property High(ByVal nRec As Integer) As Single
            Get
                Return mafHigh(nRec)
            End Get
        End Property
        Public Overrides ReadOnly Property Low(ByVal nRec As Integer) As Single
            Get
                Return mafLow(nRec)
            End Get
        End Property
        Public Overrides ReadOnly Property Volume(ByVal nRec As Integer) As Single
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property OpenInt(ByVal nRec As Integer) As Single
            Get
                Return 0
            End Get
        End Property
        Public Overrides Property TBO(ByVal nRec As Integer) As Integer
            Get
                Return nRec
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property
        Public Overrides ReadOnly Property ATR(ByVal nRec As Integer) As Single
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property ATREx(ByVal nRec As Integer, ByVal lPeriods As Integer) As Single
            Get
                Return 0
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
        Public Overrides ReadOnly Property Periodicity() As enuPeriodicity
            Get
                Return enuPeriodicity.Daily
            End Get
        End Property
        Public Overrides ReadOnly Property Compression() As Short
            Get
                Return 1
            End Get
        End Property
        Public Overrides ReadOnly Property TickSize() As Double
            Get
                Return 0.01
            End Get
        End Property
        Public Overrides Property ProfitData() As IProfitData
        Public Overrides Function COTCmdtyData() As CCOTCommodityDataBase
            Return Nothing
        End Function
        Public Overrides ReadOnly Property TradePeriodPC() As INSTradePeriodPC
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property TradePeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides Function FindRecordByDate(ByVal dDate As Date) As Integer
            Return Array.FindLastIndex(madDate, Function(d) d <= dDate)
        End Function
        Public Overrides Function FindRecordByTBO(ByVal lTBO As Integer) As Integer
            Return lTBO
        End Function
        Public Overrides Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
            Return Nothing
        End Function
        Public Overrides Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
            Return Nothing
        End Function
    End Class

    ''' <summary>The real library with the NYSE's advancing and declining issues as its breadth data.</summary>
    Private Class CBreadthLib
        Inherits OTIndi2009.CIndicatorLib
        Protected Overrides Function BreadthData(ByVal nExchange As enuMarketBreadthExchange, ByVal sSeries As String, ByVal oDP As CNSDPBase, ByRef lOffset As Integer, ByRef lNumRec As Integer) As Single()
            If nExchange <> enuMarketBreadthExchange.conNYSE Then Return Nothing
            lOffset = 0 : lNumRec = oDP.NumRec
            Return If(sSeries = "ADV", New Single() {1500, 1200, 1800, 1000}, New Single() {1000, 1400, 1100, 1600})
        End Function
    End Class

    ''' <summary>Four daily bars (high, low, close): 10/8/9, 12/9/11, 13/10/12, 12/10/11.</summary>
    Private Shared Function DailyBars() As CSeries
        Dim adDate() As Date = {#1/5/2009#, #1/6/2009#, #1/7/2009#, #1/8/2009#}
        Return New CSeries(adDate, {10, 12, 13, 12}, {8, 9, 10, 10}, {9, 11, 12, 11})
    End Function

    Private Shared Sub Start(ByVal oSeries As CNSDPBase, Optional ByVal oLib As CIndicatorLibBase = Nothing)
        _modIndicators._Initialize(If(oLib, New OTIndi2009.CIndicatorLib()))
        _modMain.SymbolData = oSeries
        _modMain._SetVBAFailure(False)
    End Sub

    Private Shared Sub AssertSeries(ByVal afExpected() As Single, ByVal afActual() As Single)
        Assert.Equal(afExpected.Length, afActual.Length)
        For i As Integer = 0 To afExpected.Length - 1
            Assert.Equal(afExpected(i), afActual(i), 3)
        Next
    End Sub

    ''' <summary>SMA(2) of the closes 9, 11, 12, 11: -, 10, 11.5, 11.5; the array form agrees.</summary>
    <Fact>
    Public Sub IndicatorOnSymbolEqualsItsArrayForm()
        Dim oSeries As CSeries = DailyBars()
        Start(oSeries)
        AssertSeries({0, 10, 11.5, 11.5}, _modIndicators.MovingAverageSimple(2))
        AssertSeries(_modIndicators.MovingAverageSimple(2), _modIndicators.MovingAverageSimple(oSeries.ArrClose(), 2))
        Assert.False(_modMain._GetVBAFailure())
    End Sub

    ''' <summary>A rolling sum of an array, and the NYSE advance/decline line: 500, 300, 1000, 400.</summary>
    <Fact>
    Public Sub MathAndMarketBreadthFunctions()
        Start(DailyBars(), New CBreadthLib())
        AssertSeries({0, 5, 7, 9}, _modIndicators.Summation(New Single() {2, 3, 4, 5}, 2))
        AssertSeries({500, 300, 1000, 400}, _modIndicators.MB_AdvanceDeclineLine(CIndicatorLibBase.enuMarketBreadthExchange.conNYSE))
        Assert.False(_modMain._GetVBAFailure())
    End Sub

    ''' <summary>Five-minute bars from 9:30: AfterTime(9, 40) flags 9:40 on (-1), BeforeTime the rest.</summary>
    <Fact>
    Public Sub SessionFilterOnIntradayBars()
        Dim adDate() As Date = {#1/5/2009 9:30:00 AM#, #1/5/2009 9:35:00 AM#, #1/5/2009 9:40:00 AM#, #1/5/2009 9:45:00 AM#}
        Start(New CSeries(adDate, {1, 1, 1, 1}, {1, 1, 1, 1}, {1, 1, 1, 1}))
        AssertSeries({0, 0, -1, -1}, _modIndicators.AfterTime(9, 40))
        AssertSeries({-1, -1, 0, 0}, _modIndicators.BeforeTime(9, 40))
    End Sub

    ''' <summary>
    ''' From the previous day: 10/8/9 gives pivot 9, R1 10, S1 8; 12/9/11 gives pivot 10.6667, R1 12.3333;
    ''' 13/10/12 gives pivot 11.6667, R1 13.3333.
    ''' </summary>
    <Fact>
    Public Sub FloorPivotFromThePreviousDay()
        Start(DailyBars())
        AssertSeries({0, 9, 10.6667, 11.6667}, _modIndicators.FloorPivot(0))
        AssertSeries({0, 9, 10.6667, 11.6667}, _modIndicators.FloorPivot(6))
        AssertSeries({0, 10, 12.3333, 13.3333}, _modIndicators.FloorPivot(1))
        AssertSeries({0, 8, 9.3333, 10.3333}, _modIndicators.FloorPivot(2))
    End Sub

    ''' <summary>Intraday: the second day's bars all get the first day's levels (high 12, low 8, last close 11).</summary>
    <Fact>
    Public Sub DailyFloorPivotOnIntradayBars()
        Dim adDate() As Date = {#1/5/2009 10:00:00 AM#, #1/5/2009 3:00:00 PM#, #1/6/2009 10:00:00 AM#, #1/6/2009 3:00:00 PM#}
        Start(New CSeries(adDate, {10, 12, 14, 13}, {8, 9, 12, 11}, {9, 11, 13, 12}))
        AssertSeries({0, 0, 31 / 3.0F, 31 / 3.0F}, _modIndicators.FloorPivotDaily(0))
    End Sub

    ''' <summary>A period of 0, and a plug-in whose add-on isn't installed: flagged, one zero per bar.</summary>
    <Fact>
    Public Sub BadInputAndMissingPlugInFail()
        Start(DailyBars())
        AssertSeries({0, 0, 0, 0}, _modIndicators.MovingAverageSimple(0))
        Assert.True(_modMain._GetVBAFailure())

        _modMain._SetVBAFailure(False)
        AssertSeries({0, 0, 0, 0}, _modIndicators.TrendBreak(20))
        Assert.True(_modMain._GetVBAFailure())
    End Sub

End Class
