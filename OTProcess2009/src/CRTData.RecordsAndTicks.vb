Option Compare Text
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' A symbol's real-time data: one price series for each periodicity and compression asked of it
''' (its PC records), built from the saved bars and then from each trade that comes in. It tells the
''' listeners that subscribed (AddNotify) of each trade and new bar.
''' </summary>
Partial Public Class CRTData

    ''' <summary>
    ''' One periodicity and compression of the symbol, and its series.
    ''' </summary>
    Private Class PCInfo
        Public Periodicity As enuPeriodicity
        Public Compression As Short
        ''' <summary>
        ''' How many bars the series keeps at least.
        ''' </summary>
        Public MinRecs As Integer
        Public oDP As CDP
        Public oTradePeriodPC As INSTradePeriodPC
        Public dLastSaved As Date
        Public dRequested As Date
        Public DataLoadIsPending As Boolean
        Public InitialDataLoaded As Boolean
        Public bDataSavedUpToDate As Boolean
        Public DataOutdated As Boolean
    End Class

    Private msSymbol As String = ""
    Private msCountry As String = ""
    Private msExchange As String = ""
    Private mnSymbolType As enuSymbolType
    Private msName As String = ""
    Private msGroup As String = ""
    Private msDataSource As String = ""
    Private msDataPath As String = ""
    Private moSymbol As CSymbol
    Private moDPMgr As New CDPMgr

    Private maryPCS() As PCInfo = New PCInfo() {}
    Private mnPCCount As Integer
    Private mcolNotify As New List(Of IOTDataNotify)
    Private mnReferences As Integer

    Private mfPriceModifier As Single
    Private mfSavedPriceModifier As Single
    Private mbCallLoadOTData As Boolean
    Private mbAdjustNumRec As Boolean
    Private mdStartDate As Date

    ' The last trade.
    Private mdTradeTime As Date
    Private mfLast As Single
    Private mfTradeSize As Single

#Region " Symbol "
    Public Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        moSymbol = New CSymbol
        moSymbol.Initialize(sSymbol, sCountry, sExchange, nSymbolType)
        msName = moSymbol.GetString("Name")
        msGroup = moSymbol.GetString("Group")
        msDataPath = goGlobals.SymbolDir
    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property SymbolType() As enuSymbolType
        Get
            Return mnSymbolType
        End Get
    End Property

    Friend Sub AddReference()
        mnReferences += 1
    End Sub

    Friend Function ReleaseReference() As Integer
        mnReferences -= 1
        Return mnReferences
    End Function
#End Region

#Region " PC records "
    ''' <summary>
    ''' The index of the periodicity and compression, added (keeping at least nMinRecs bars) when
    ''' the symbol has no series of it yet.
    ''' </summary>
    Public Function PCRecord(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nMinRecs As Integer) As Integer
        Dim nIndex As Integer
        For nIndex = 0 To mnPCCount - 1
            If maryPCS(nIndex).Periodicity = nPeriodicity AndAlso maryPCS(nIndex).Compression = nCompression Then
                If nMinRecs > maryPCS(nIndex).MinRecs Then maryPCS(nIndex).MinRecs = nMinRecs
                Return nIndex
            End If
        Next
        ReDim Preserve maryPCS(mnPCCount)
        maryPCS(mnPCCount) = New PCInfo With {.Periodicity = nPeriodicity, .Compression = nCompression, .MinRecs = nMinRecs, _
            .oTradePeriodPC = moDPMgr.GetTradePeriod(msSymbol, msCountry, msExchange, nPeriodicity, nCompression), .DataLoadIsPending = True}
        mnPCCount += 1
        Return mnPCCount - 1
    End Function

    ''' <summary>
    ''' The series of the periodicity and compression (empty until its bars are loaded).
    ''' </summary>
    Public Function GetDP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CDP
        Dim nIndex As Integer = PCRecord(nPeriodicity, nCompression, 0)
        ValidateDP(nIndex, 0, DataNow)
        Return maryPCS(nIndex).oDP
    End Function

    ''' <summary>
    ''' Loads the series still pending: intraday and tick series from the saved real-time data, the
    ''' others through the program's end-of-day load.
    ''' </summary>
    Public Sub LoadData()
        For nIndex As Integer = 0 To mnPCCount - 1
            If maryPCS(nIndex).DataLoadIsPending Then
                ValidateDP(nIndex, 0, DataNow)
                If maryPCS(nIndex).Periodicity = enuPeriodicity.Intraday OrElse maryPCS(nIndex).Periodicity = enuPeriodicity.Tick Then
                    CreateDP_RT(nIndex)
                Else
                    CreateDP_EOD(nIndex)
                End If
            End If
        Next
    End Sub

    Private Sub InitializeDP(ByVal oDP As CDP, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        moDPMgr.InitializeDP(oDP, moSymbol, nPeriodicity, nCompression)
    End Sub

    ''' <summary>
    ''' The program's clock (goGlobals.OT_Now: the simulated date in the lab and game modes).
    ''' </summary>
    Private Function DataNow() As Date
        Return goGlobals.OT_Now
    End Function

    Private Sub AttachTrendLineToDP(ByVal oDP As CDP)
        ' The charts' drawn trendlines (CGraphicalObjects) hold none for a series yet.
    End Sub

    ''' <summary>
    ''' The first bar still wanted after the last bar and the last save.
    ''' </summary>
    Private Function AdjustStartDate(ByVal dLastBar As Date, ByVal dLastSaved As Date, ByVal oTradePeriodPC As INSTradePeriodPC) As Date
        Return oTradePeriodPC.DateBarsAfter(If(dLastSaved > dLastBar, dLastSaved, dLastBar), 1)
    End Function

    ''' <summary>
    ''' The next smaller of the usual intraday compressions (60, 30, 15, 10, 5, 1 minutes).
    ''' </summary>
    Private Function CalcLowerCompression(ByVal nCompression As Short) As Short
        For Each nLower As Short In New Short() {60, 30, 15, 10, 5}
            If nLower < nCompression Then Return nLower
        Next
        Return 1
    End Function

    ''' <summary>
    ''' The first of the nNumRec dates (in order) at or after dDate (bFirstAfter), or the last one
    ''' at or before it; nNumRec when every date is before it.
    ''' </summary>
    Private Function BinarySearchDate(ByVal adDate() As Date, ByVal nNumRec As Integer, ByVal dDate As Date, ByVal bFirstAfter As Boolean) As Integer
        Dim nLow As Integer = 0
        Dim nHigh As Integer = nNumRec
        Do While nLow < nHigh
            Dim nMiddle As Integer = (nLow + nHigh) \ 2
            If adDate(nMiddle) < dDate Then nLow = nMiddle + 1 Else nHigh = nMiddle
        Loop
        If Not bFirstAfter AndAlso (nLow = nNumRec OrElse adDate(nLow) > dDate) Then nLow -= 1
        Return nLow
    End Function

    Private Sub TraceInfo(ByVal sFormat As String, ByVal ParamArray avArgs() As Object)
        Trace.WriteLineIf(gtsDebugRealTime.TraceInfo, String.Format(sFormat, avArgs))
    End Sub

    ''' <summary>
    ''' Gives the series the profit data of its symbol's record (price factor, leverage, pip, spread,
    ''' margin) unless it has its own; the symbol list holds no earnings or analysts' estimates.
    ''' </summary>
    Friend Shared Sub SetDPWithProfitDataNET(ByVal bSaved As Boolean, ByVal oDP As CDP, ByVal nSymbolType As enuSymbolType, ByVal oTradePeriodPC As INSTradePeriodPC, ByVal oDPMgr As IOTDPMgr)
        Dim oSymbol As INSSymbol

        If oDP.ProfitData IsNot Nothing Then Exit Sub
        oSymbol = oDPMgr.GetSymbolObject(oDP)
        If oSymbol Is Nothing Then Exit Sub
        oDP.ProfitData = New CProfitData With {.SymbolType = nSymbolType, .PriceFactor = oSymbol.PriceFactor, .Pip = oSymbol.Pip, .Spread = oSymbol.Spread, _
                                               .DefaultMargin = oSymbol.Margin, .Leverage = If(oSymbol.Leverage > 0, oSymbol.Leverage, 1)}
    End Sub
#End Region

#Region " Trades "
    Public Sub AddNotify(ByVal oNotify As IOTDataNotify)
        If Not mcolNotify.Contains(oNotify) Then mcolNotify.Add(oNotify)
    End Sub

    Public Sub RemoveNotify(ByVal oNotify As IOTDataNotify)
        mcolNotify.Remove(oNotify)
    End Sub

    ''' <summary>
    ''' A trade of the symbol: it goes into the current bar of each series (or starts the next one),
    ''' and the listeners are told of it and of the bars it started.
    ''' </summary>
    Public Sub AddTick(ByVal dTime As Date, ByVal fPrice As Single, ByVal fSize As Single, ByVal bLastTick As Boolean)
        Dim anNewBars(mnPCCount - 1) As Integer

        mdTradeTime = dTime
        mfLast = CSng(AdjustPrice(fPrice, True))
        mfTradeSize = fSize
        For nIndex As Integer = 0 To mnPCCount - 1
            If maryPCS(nIndex).oDP IsNot Nothing Then
                anNewBars(nIndex) = maryPCS(nIndex).oDP.ProcessTicks(New Date() {dTime}, New Single() {mfLast}, New Single() {fSize}, 1)
            End If
        Next
        For Each oNotify As IOTDataNotify In mcolNotify.ToArray()
            oNotify.NotifyTick(Me, True, bLastTick)
            For nIndex As Integer = 0 To mnPCCount - 1
                If anNewBars(nIndex) > 0 Then oNotify.NotifyBars(Me, maryPCS(nIndex).Periodicity, maryPCS(nIndex).Compression, anNewBars(nIndex))
            Next
        Next
    End Sub

    Public Function GetRTFieldValue(ByVal nRTField As enuField, ByRef dTimeStamp As Date) As Double Implements IOTRTData.GetRTFieldValue
        dTimeStamp = mdTradeTime
        Select Case nRTField
            Case enuField.enuFieldLast : Return mfLast
            Case enuField.enuFieldTradeSize : Return mfTradeSize
            Case enuField.enuFieldTradeTime : Return mdTradeTime.ToOADate()
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' A trade from the data source that this symbol listens to.
    ''' </summary>
    Public Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick
        Dim dTime As Date
        If Not bTrade Then Exit Sub
        Dim fPrice As Single = CSng(oRTData.GetRTFieldValue(enuField.enuFieldLast, dTime))
        AddTick(dTime, fPrice, CSng(oRTData.GetRTFieldValue(enuField.enuFieldTradeSize, Nothing)), bLastTick)
    End Sub

    Public Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
        ' The series build their bars from the trades themselves.
    End Sub

    Public Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange
        For Each oNotify As IOTDataNotify In mcolNotify.ToArray()
            oNotify.NotifyChange(Me, nMessage, nPeriodicity, nCompression)
        Next
    End Sub

    Public ReadOnly Property Name() As String Implements IOTDataNotify.Name
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
        Get
            Return False
        End Get
    End Property
#End Region

End Class
