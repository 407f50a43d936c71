' Connects the brokerage engine to the signal-watch host passed to the constructor, in both
' directions. Broker, order, order-notification, position, alert and fulcrum events arrive through
' the notify interfaces and go unchanged to the matching notifier supplied at construction. Order
' executions and position additions or updates also go to the trade processor when
' TradeProcessorServerEnabled allows it. IOTUtility calls run the other way, mostly straight
' through to the signal watch for charts, graphs, data references, alerts and time-zone
' conversion. Two sorted lists keyed by symbol and country cache symbol objects and the last
' position value written to each symbol. Dispose releases the trade processor client and the
' cached symbols, so the instance must not be used afterwards.
Imports ObroVia
Imports OTMBTrading2009
Imports OTNirvanaBroker2009
Imports OTInteractiveBrokers2009
Imports RalviVio
Imports OTTradePlanEngine2009
Imports BradaTia
''' <summary>
''' Every notify interface reports the same name, "COTUtility". Each event handler forwards to the
''' notifier of the same interface that was given to the constructor.
''' </summary>
Public Class COTUtility
    Implements IOTUtility, _
                IOrderEventsNotify, _
                IOrderNotificationEventsNotify, _
                IPositionEventsNotify, _
                IBrokerEventsNotify, _
                IAlertNotify, _
                IFulcrumNotify

    ''' <summary>
    ''' Target of most IOTUtility calls. It also supplies the symbol objects cached in
    ''' mcolSymbolObjects and the time-zone manager used by the date conversions.
    ''' </summary>
    Private moSignalWatch As IOTSignalWatch
    Private moOTAlertNotify As IAlertNotify
    Private moOTFulcrumNotify As IFulcrumNotify
    Private moOTOrderNotify As IOrderEventsNotify
    Private moTradeprocessorClient As CTradeProcessorClient
    Private moOTPositionNotify As IPositionEventsNotify
    Private moOTOrderNotificationNotify As IOrderNotificationEventsNotify
    Private moOTBrokerNotify As IBrokerEventsNotify
    Private moDataManager As IDataManager
    ''' <summary>
    ''' Cache of INSSymbol objects keyed "symbol-country", for example "ABC-US". It is filled only
    ''' by GetSymbolInfo. The cached objects stay alive until Dispose releases them.
    ''' </summary>
    Private mcolSymbolObjects As SortedList
    ''' <summary>
    ''' Last integer written to each symbol's "Pos" value by SetFLPositionValue, keyed
    ''' "symbol-country". Repeated position updates with an unchanged state therefore skip the
    ''' symbol lookup and the row refresh.
    ''' </summary>
    Private mcolPositionFLValues As SortedList
    Private mnCustNum As Int32
    ''' <summary>
    ''' Stores the collaborators and customer number as given, without checking them. The two caches
    ''' start with capacity 32 and grow as needed. The trade processor client is created here and
    ''' owned by this instance, which disposes it in Dispose.
    ''' </summary>
    Friend Sub New(ByVal oSignalWatch As IOTSignalWatch, ByVal oOTAlertNotify As IAlertNotify, ByVal oOTFulcrumNotify As IFulcrumNotify, _
                    ByVal oOTOrderNotify As IOrderEventsNotify, ByVal oOTPositionNotify As IPositionEventsNotify, _
                    ByVal oOTOrderNotificationNotify As IOrderNotificationEventsNotify, ByVal oOTBrokerNotify As IBrokerEventsNotify, _
                    ByVal oDataManager As IDataManager, ByVal nCustNum As Int32)

        moSignalWatch = oSignalWatch
        moOTAlertNotify = oOTAlertNotify
        moOTFulcrumNotify = oOTFulcrumNotify
        moOTOrderNotify = oOTOrderNotify
        moOTPositionNotify = oOTPositionNotify
        moOTOrderNotificationNotify = oOTOrderNotificationNotify
        moOTBrokerNotify = oOTBrokerNotify
        moDataManager = oDataManager
        mnCustNum = nCustNum
        mcolSymbolObjects = New SortedList(32)
        mcolPositionFLValues = New SortedList(32)

        moTradeprocessorClient = New CTradeProcessorClient()

    End Sub

    ''' <summary>
    ''' The trade processor client is disposed first, then each cached symbol, and then the caches
    ''' are set to Nothing. After this call GetSymbolInfo, SetFLPositionValue and ResetOpenPositions
    ''' would fail on the missing lists, so no further calls may follow.
    ''' </summary>
    Private Sub IDisposable_Dispose() Implements IDisposable.Dispose

        If moTradeprocessorClient IsNot Nothing Then
            moTradeprocessorClient.Dispose()
        End If

        moSignalWatch = Nothing
        moOTAlertNotify = Nothing
        moOTOrderNotify = Nothing
        moOTOrderNotificationNotify = Nothing
        ' Only symbols stored by GetSymbolInfo are disposed here. SetFLPositionValue disposes its
        ' own symbol object as soon as it has used it.
        For Each oSymbol As INSSymbol In mcolSymbolObjects.Values
            oSymbol.Dispose()
        Next
        mcolSymbolObjects = Nothing
        mcolPositionFLValues = Nothing
        moDataManager = Nothing

        GC.SuppressFinalize(Me)

    End Sub


#Region "Interface - IBrokerEventsNotify"
    Private Sub IBrokerEventsNotify_OnConnect(ByVal sBroker As String) Implements IBrokerEventsNotify.OnConnect
        moOTBrokerNotify.OnConnect(sBroker)
    End Sub
    Private Sub IBrokerEventsNotify_OnDisconnect(ByVal sBroker As String) Implements IBrokerEventsNotify.OnDisconnect
        moOTBrokerNotify.OnDisconnect(sBroker)
    End Sub
    Private Sub IBrokerEventsNotify_OnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean) Implements IBrokerEventsNotify.OnLogon
        moOTBrokerNotify.OnLogon(sBroker, bSucceeded)
    End Sub
    Private Sub IBrokerEventsNotify_QuotesOnConnect(ByVal sBroker As String) Implements IBrokerEventsNotify.QuotesOnConnect
        moOTBrokerNotify.QuotesOnConnect(sBroker)
    End Sub
    Private Sub IBrokerEventsNotify_QuotesOnDisconnect(ByVal sBroker As String) Implements IBrokerEventsNotify.QuotesOnDisconnect
        moOTBrokerNotify.QuotesOnDisconnect(sBroker)
    End Sub
    Private Sub IBrokerEventsNotify_QuotesOnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean) Implements IBrokerEventsNotify.QuotesOnLogon
        moOTBrokerNotify.QuotesOnLogon(sBroker, bSucceeded)
    End Sub

    Private ReadOnly Property IBrokerEventsNotify_Name() As String Implements IBrokerEventsNotify.Name
        Get
            Return "COTUtility"
        End Get
    End Property

#End Region

#Region "Interface - IOrderEventsNotify"
    Private Sub IOrderEventsNotify_OrderAcknowledged(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderAcknowledged
        moOTOrderNotify.OrderAcknowledged(oOrder)
    End Sub
    ''' <summary>
    ''' An execution reaches three places in order: the order notifier, the trade processor client,
    ''' and the broker manager's trade processor. The last one only gets the fill price logged when
    ''' the server check passes.
    ''' </summary>
    Private Sub IOrderEventsNotify_OrderExecuted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderExecuted
        moOTOrderNotify.OrderExecuted(oOrder)
        moTradeprocessorClient.OrderExecuted(oOrder)
        If Me.TradeProcessorServerEnabled Then
            CType(goBrokerManager, CBrokerManager).TradeProcessor.LogOrderUpdateFillPrice(oOrder)
        End If
    End Sub

    Private Sub IOrderEventsNotify_OrderReplacePlaced(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderReplacePlaced
        moOTOrderNotify.OrderReplacePlaced(oOrder)
    End Sub
    Private Sub IOrderEventsNotify_OrderReplaceRejected(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderReplaceRejected
        moOTOrderNotify.OrderReplaceRejected(oOrder)
    End Sub
    Private Sub IOrderEventsNotify_OrderRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderRemoved
        moOTOrderNotify.OrderRemoved(oOrder)
    End Sub
    Private Sub IOrderEventsNotify_OrderSubmitted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderSubmitted
        moOTOrderNotify.OrderSubmitted(oOrder)
    End Sub
    Private Sub IOrderEventsNotify_OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String) Implements IOrderEventsNotify.OrderSubmissionError
        moOTOrderNotify.OrderSubmissionError(oOrder, sError)
    End Sub

    Private Sub IOrderEventsNotify_OrderHistoryAdded(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryAdded
        moOTOrderNotify.OrderHistoryAdded(oOrder)
    End Sub
    Private Sub IOrderEventsNotify_OrderHistoryRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryRemoved
        moOTOrderNotify.OrderHistoryRemoved(oOrder)
    End Sub

    Private ReadOnly Property IOrderEventsNotify_Name() As String Implements IOrderEventsNotify.Name
        Get
            Return "COTUtility"
        End Get
    End Property

#End Region

#Region "Interface - IPositionEventsNotify"
    ''' <summary>
    ''' Besides the normal notification, a new position is sent to the trade processor as a
    ''' modification when it is enabled. PositionRemoved does not do this.
    ''' </summary>
    Private Sub IPositionEventsNotify_PositionAdded(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionAdded
        moOTPositionNotify.PositionAdded(oPosition)
        If Me.TradeProcessorServerEnabled Then
            CType(goBrokerManager, CBrokerManager).TradeProcessor.PositionModified(oPosition)
        End If
    End Sub

    Private Sub IPositionEventsNotify_PositionRemoved(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionRemoved
        moOTPositionNotify.PositionRemoved(oPosition)
    End Sub

    ''' <summary>
    ''' Updates follow the same two-step path as PositionAdded, so the trade processor sees every
    ''' addition and every change.
    ''' </summary>
    Private Sub IPositionEventsNotify_PositionUpdated(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionUpdated

        moOTPositionNotify.PositionUpdated(oPosition)
        If Me.TradeProcessorServerEnabled Then
            CType(goBrokerManager, CBrokerManager).TradeProcessor.PositionModified(oPosition)
        End If

    End Sub

    Private Sub IPositionEventsNotify_PositionHistoryAdded(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionHistoryAdded
        moOTPositionNotify.PositionHistoryAdded(oPosition)
    End Sub

    Private Sub IPositionEventsNotify_PositionHistoryRemoved(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionHistoryRemoved
        moOTPositionNotify.PositionHistoryRemoved(oPosition)
    End Sub

    Private Sub IPositionEventsNotify_PositionHistoryUpdated(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionHistoryUpdated
        moOTPositionNotify.PositionHistoryUpdated(oPosition)
    End Sub

    Private ReadOnly Property IPositionEventsNotify_Name() As String Implements IPositionEventsNotify.Name
        Get
            Return "COTUtility"
        End Get
    End Property

#End Region

#Region "Interface - IOrderNotificationEventsNotify"

    Private Sub IOrderNotificationEventsNotify_OrderNotificationSubmitted(ByVal oOrder As IOrder) Implements IOrderNotificationEventsNotify.OrderNotificationSubmitted
        moOTOrderNotificationNotify.OrderNotificationSubmitted(oOrder)
    End Sub

    Private Sub IOrderNotificationEventsNotify_OrderNotificationAcknowledged(ByVal oOrder As IOrder) Implements IOrderNotificationEventsNotify.OrderNotificationAcknowledged
        moOTOrderNotificationNotify.OrderNotificationAcknowledged(oOrder)
    End Sub
    Private Sub IOrderNotificationEventsNotify_OrderNotificationRemoved(ByVal oOrder As IOrder) Implements IOrderNotificationEventsNotify.OrderNotificationRemoved
        moOTOrderNotificationNotify.OrderNotificationRemoved(oOrder)
    End Sub

    Private Sub IOrderNotificationEventsNotify_OrderNotificationHistoryAdded(ByVal oOrder As IOrder) Implements IOrderNotificationEventsNotify.OrderNotificationHistoryAdded
        moOTOrderNotificationNotify.OrderNotificationHistoryAdded(oOrder)
    End Sub
    Private Sub IOrderNotificationEventsNotify_OrderNotificationHistoryDeleted(ByVal oOrder As IOrder) Implements IOrderNotificationEventsNotify.OrderNotificationHistoryDeleted
        moOTOrderNotificationNotify.OrderNotificationHistoryDeleted(oOrder)
    End Sub

    Private ReadOnly Property IOrderNotificationEventsNotify_Name() As String Implements IOrderNotificationEventsNotify.Name
        Get
            Return "COTUtility"
        End Get
    End Property

#End Region

#Region "Interface - IAlertNotify"


    Private Sub IAlertNotify_AlertFired(ByVal oAlert As IAlert) Implements IAlertNotify.AlertFired
        moOTAlertNotify.AlertFired(oAlert)
    End Sub

    Private ReadOnly Property IAlertNotify_Name() As String Implements IAlertNotify.Name
        Get
            Return "COTUtility"
        End Get
    End Property

#End Region

#Region "Interface - IFulcrumNotify"

    Private Sub IFulcrumNotify_FulcrumFired(ByVal oFulcrum As IFulcrum) Implements IFulcrumNotify.FulcrumFired
        moOTFulcrumNotify.FulcrumFired(oFulcrum)
    End Sub

    Private ReadOnly Property IFulcrumNotify_Name() As String Implements IFulcrumNotify.Name
        Get
            Return "COTUtility"
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Reads the client's indexed default property, keyed by broker, account name and the flag.
    ''' SetSendTradesToTradeProcessor writes the same property with the same three keys.
    ''' </summary>
    Private Function GetSendTradesToTradeProcessor(ByVal sBroker As String, ByVal sAccountName As String, ByVal bTradeCollector As Boolean) As Boolean Implements IOTUtility.GetSendTradesToTradeProcessor
        Return moTradeprocessorClient(sBroker, sAccountName, bTradeCollector)
    End Function

    ''' <summary>
    ''' The AndAlso chain short-circuits in order: the security authorisation is checked first, then
    ''' that the broker manager and its TradeProcessor exist, and finally its Enabled flag. The
    ''' trade processor is therefore never touched when any earlier test fails.
    ''' </summary>
    Public ReadOnly Property TradeProcessorServerEnabled() As Boolean Implements IOTUtility.TradeProcessorServerEnabled
        Get
            Dim ex As Exception = Nothing
            Dim sNativeErrStack As String = String.Empty
            Try
                'check to see if this user has authorization to run TP on their machine
                Return goSecurity.AuthorizedTradeProcessorServer() AndAlso goBrokerManager IsNot Nothing AndAlso CType(goBrokerManager, CBrokerManager).TradeProcessor IsNot Nothing AndAlso CType(goBrokerManager, CBrokerManager).TradeProcessor.Enabled
            Catch ex When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The third argument fills the same key position that GetSendTradesToTradeProcessor reads as
    ''' bTradeCollector. A value stored here is therefore read back with the same broker, account
    ''' and flag.
    ''' </summary>
    Private Sub SetSendTradesToTradeProcessor(ByVal sBroker As String, ByVal sAccountName As String, ByVal bEliteTrader As Boolean, ByVal bSend As Boolean) Implements IOTUtility.SetSendTradesToTradeProcessor

        moTradeprocessorClient(sBroker, sAccountName, bEliteTrader) = bSend

    End Sub

    ''' <summary>
    ''' The URI, port and send timeout are returned through the ByRef arguments exactly as the
    ''' client supplies them.
    ''' </summary>
    Private Sub GetTradeProcessorURL(ByRef sURI As String, ByRef nPort As Integer, ByRef nSendTimeOut As Integer) Implements IOTUtility.GetTradeProcessorURL

        moTradeprocessorClient.GetTradeProcessorURL(sURI, nPort, nSendTimeOut)

    End Sub

    Private Sub SetTradeProcessorURL(ByVal sURI As String, ByVal nPort As Integer, ByVal nSendTimeout As Integer) Implements IOTUtility.SetTradeProcessorURL

        moTradeprocessorClient.SetTradeProcessorURL(sURI, nPort, nSendTimeout)

    End Sub

    ''' <summary>
    ''' The list starts empty and is filled only for enuStops. For any other type nCount stays 0, so
    ''' the loop does not run and an empty list is returned. Symbols become keys and prog IDs become
    ''' values. SortedList.Add throws on a duplicate or null key.
    ''' </summary>
    Private Function GetSDKCollection(ByVal nType As IOTUtility.enuSDKCollectionType) As SortedList Implements IOTUtility.GetSDKCollection

        Dim colSortedList As SortedList = Nothing

        Dim asSDKCollectionSymbol(), asProgIDs() As String
        Dim nCount, nLoop As Integer

        colSortedList = New SortedList

        Select Case nType
            Case IOTUtility.enuSDKCollectionType.enuStops
                nCount = moSignalWatch.GetAllStops(asSDKCollectionSymbol, asProgIDs)
        End Select

        ' This relies on GetAllStops returning a count no larger than the length of either array
        ' it fills.
        For nLoop = 0 To nCount - 1
            colSortedList.Add(asSDKCollectionSymbol(nLoop), asProgIDs(nLoop))
        Next

        Return colSortedList
    End Function

    Private Function GetIndicatorLib() As CIndicatorLibBase Implements IOTUtility.IndicatorLib

        Return moSignalWatch.IndicatorLib
    End Function


    Private Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTUtility.RefreshChart

        Call moSignalWatch.RefreshChart(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    Private Sub RefreshCharts() Implements IOTUtility.RefreshCharts
        Call moSignalWatch.RefreshCharts()
    End Sub

    Private Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify) As IOTRTData Implements IOTUtility.GetDataReference
        Return moSignalWatch.GetDataReference(sSymbol, sCountry, sExchange, nSymbolType, oDataNotify)
    End Function

    Private Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oDataNotify As IOTDataNotify) Implements IOTUtility.FreeDataReference
        Call moSignalWatch.FreeDataReference(oData, oDataNotify)
    End Sub

    Private Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByRef sHandle As String) Implements IOTUtility.SubscribeAnalyzeNotification
        Call moSignalWatch.SubscribeAnalyzeNotification(oNotify, sHandle)
    End Sub

    Private Sub UnSubscribeAnalyzeNotification(ByVal sHandle As String) Implements IOTUtility.UnSubscribeAnalyzeNotification
        Call moSignalWatch.UnSubscribeAnalyzeNotification(sHandle)
    End Sub

    ''' <summary>
    ''' Example: "ABC" and "US" give the key "ABC-US". A hit returns the cached object. A miss asks
    ''' the signal watch and caches the result only when it is not Nothing, so an unavailable symbol
    ''' is looked up again on the next call. The function returns True exactly when oSymbol ends up
    ''' set.
    ''' </summary>
    Private Function GetSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByRef oSymbol As INSSymbol) As Boolean Implements IOTUtility.GetSymbolInfo
        Dim sKey As String = sSymbol & "-" & sCountry

        If mcolSymbolObjects.Contains(sKey) Then
            oSymbol = mcolSymbolObjects.Item(sKey)
        Else
            oSymbol = moSignalWatch.GetSymbol(sSymbol, sCountry)
            'Unavailable objects cannot be kept in memory for reuse as these may become available at any time
            If oSymbol IsNot Nothing Then
                mcolSymbolObjects.Add(sKey, oSymbol)
            End If
        End If

        Return (oSymbol IsNot Nothing)
    End Function

    Private Function AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean Implements IOTUtility.AddGraph

        Return moSignalWatch.AddGraph(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, oGraph)

    End Function

    Private Function ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean Implements IOTUtility.ChangeGraph

        Return moSignalWatch.ChangeGraph(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, oGraph)

    End Function

    Private Function DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean Implements IOTUtility.DeleteGraph

        Return moSignalWatch.DeleteGraph(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, oGraph)

    End Function

    Private Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nTag As Integer) As IOTGraph Implements IOTUtility.GetGraph

        Return moSignalWatch.GetGraph(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, nGraphType, nTag)

    End Function

    Private Function CreateStop(ByVal sProgID As String) As CStopBase Implements IOTUtility.CreateStop
        Return moSignalWatch.CreatePlottable(sProgID)
    End Function

    Private Function GetMarketDate(ByVal oTP As INSTradePeriodPC) As Date Implements IOTUtility.GetMarketDate
        Return moSignalWatch.GetMarketDate(oTP)
    End Function

    Private ReadOnly Property Mode() As enuMode Implements IOTUtility.Mode
        Get
            Return moSignalWatch.Mode
        End Get
    End Property

    Private Sub GetCurrentPC(ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short) Implements IOTUtility.GetCurrentPC
        nPeriodicity = moSignalWatch.Periodicity
        nCompression = moSignalWatch.Compression
    End Sub

    Private Sub EnableTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bEnable As Boolean, ByVal nAlertLine As Short) Implements IOTUtility.EnableTrendlineAlert
        Call moSignalWatch.EnableTrendlineAlert(sSymbol, sCountry, sExchange, nSymbolType, nAlertID, bEnable, nAlertLine)
    End Sub

    Private Sub RemoveTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bRemoveChart As Boolean) Implements IOTUtility.RemoveTrendlineAlert
        moSignalWatch.RemoveTrendlineAlert(sSymbol, sCountry, sExchange, nSymbolType, nAlertID, bRemoveChart)
    End Sub

    Private Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer) Implements IOTUtility.RemoveFulcrum
        Call moSignalWatch.RemoveFulcrum(sSymbol, sCountry, sExchange, nSymbolType, nFulcrumID)
    End Sub

    ''' <summary>
    ''' The caller's arrays are replaced only when the signal watch reports at least one loaded
    ''' pair. On zero or a negative count they keep whatever they held before. The count is returned
    ''' as given, widened to Long.
    ''' </summary>
    Private Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Long Implements IOTUtility.LoadedPCs

        Dim anLoadedCompressions() As Short
        Dim anLoadedPeriodicities() As enuPeriodicity
        Dim nRet As Integer

        nRet = moSignalWatch.LoadedPCs(anLoadedPeriodicities, anLoadedCompressions)
        If nRet > 0 Then
            anPeriodicities = anLoadedPeriodicities
            anCompressions = anLoadedCompressions
        End If

        Return nRet
    End Function

    Private Sub SetBroker(ByVal sBroker As String) Implements IOTUtility.SetBroker
        moSignalWatch.SetBroker(sBroker)
    End Sub

    ''' <summary>
    ''' Both comparisons are evaluated. SimTrade is not counted here, although SetFLPositionValue
    ''' treats it as a reason to skip its work.
    ''' </summary>
    Private Function SimMode() As Boolean Implements IOTUtility.SimMode
        Return (moSignalWatch.Mode = enuMode.SimLog Or moSignalWatch.Mode = enuMode.SimNews)
    End Function

    ''' <summary>
    ''' Only the symbol text is passed, so the row is identified without country or exchange.
    ''' </summary>
    Private Sub RefreshRowFL(ByVal sSymbol As String) Implements IOTUtility.RefreshRowFL
        Call moSignalWatch.RefreshRowFL(sSymbol)
    End Sub

    ''' <summary>
    ''' The symbol must not be Nothing. Its symbol, country, exchange and type are read from it and
    ''' passed to the signal watch's AddSymbol, whose result is returned.
    ''' </summary>
    Private Function EnsureSymbolInFL(ByVal oSymbol As INSSymbol) As Boolean Implements IOTUtility.EnsureSymbolInFL
        Return moSignalWatch.AddSymbol(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType)
    End Function

    ''' <summary>
    ''' Periodicity and compression are applied first, so they are already in place when
    ''' ReplaceChart runs. Only the symbol text reaches ReplaceChart itself.
    ''' </summary>
    Private Sub ReplaceChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
                             ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTUtility.ReplaceChart

        moSignalWatch.PeriodicityCompression(nPeriodicity, nCompression)
        moSignalWatch.ReplaceChart(sSymbol)
    End Sub

    Private Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTUtility.PeriodicityCompression
        moSignalWatch.PeriodicityCompression(nPeriodicity, nCompression)
    End Sub

    Private Sub NotificationsAlert(ByVal bEnable As Boolean) Implements IOTUtility.NotificationsAlert
        moSignalWatch.NotificationsAlert(bEnable)
    End Sub

    Private Sub PerformNirvanaSubCheck() Implements IOTUtility.PerformNirvanaSubCheck
        Call moSignalWatch.PerformNirvanaSubCheck()
    End Sub

    Private Sub RefreshBrokerList() Implements IOTUtility.RefreshBrokerList
        Call moSignalWatch.RefreshBrokerList()
    End Sub

    Private Sub MainWindowDetails(ByRef oWindow As IWindowInfo) Implements IOTUtility.MainWindowDetails
        Call moSignalWatch.MainWindowDetails(oWindow)
    End Sub

    Private Sub MainChartDetails(ByRef oWindow As IWindowInfo) Implements IOTUtility.MainChartDetails
        Call moSignalWatch.MainChartDetails(oWindow)
    End Sub

    ''' <summary>
    ''' If the signal watch leaves the window as Nothing, the getter falls through and returns the
    ''' Integer default, 0.
    ''' </summary>
    Private ReadOnly Property ActiveChartHandle() As Integer Implements IOTUtility.ActiveChartHandle
        Get
            Dim oWindow As IWindowInfo
            Call moSignalWatch.MainChartDetails(oWindow)
            If oWindow IsNot Nothing Then
                Return oWindow.Handle
            End If
        End Get

    End Property


    ''' <summary>
    ''' Clearing the cache makes the next SetFLPositionValue write each symbol's value again, even
    ''' when the state has not changed. The signal watch is then reset and its result is returned.
    ''' </summary>
    Private Function ResetOpenPositions() As Boolean Implements IOTUtility.ResetOpenPositions
        If mcolPositionFLValues IsNot Nothing Then
            mcolPositionFLValues.Clear()
        End If
        Return moSignalWatch.ResetOpenPositions()
    End Function

    ''' <summary>
    ''' Turns a position into one integer, writes it to the symbol's "Pos" long value and refreshes
    ''' that symbol's row. Nothing is done in SimTrade mode, or when the value matches the cached
    ''' one.
    ''' </summary>
    Private Sub SetFLPositionValue(ByVal oPosition As IPosition) Implements IOTUtility.SetFLPositionValue
        Dim nValue As Integer
        Dim oSymbol As INSSymbol
        Dim fAggregateQuantity As Single
        Dim sKey As String

        If Me.Mode = enuMode.SimTrade Then
            Exit Sub
        End If

        nValue = 0
        'Prioritize aggregate quantity over closeable quantity.  Orders can shift from manual to automated several 
        '   times in a day which could shift the open quantity value from aggregate to closeable quantity.
        fAggregateQuantity = oPosition.AggregateQuantity
        ' Example: an aggregate quantity of 0 with a closeable quantity of -100 gives -100, which
        ' the Select below turns into 2.
        If fAggregateQuantity = 0 Then
            'Use the closeable quantity to assess for long/short
            fAggregateQuantity = oPosition.CloseableQuantity
        End If
        ' Select Case True takes the first true case, so pending orders win over quantity. A
        ' pending sell of 50 with an entry price of 0 gives 7 even if the quantity is +100. With
        ' no pending order and no entry-price condition met, +100 gives 1 and -100 gives 2. A
        ' quantity of 0 gives 0.
        Select Case True
            Case oPosition.PendingSellQuantity > 0 And oPosition.EntryPrice <= 0
                nValue = 7
            Case oPosition.PendingBuyQuantity > 0 And oPosition.EntryPrice <= 0
                nValue = 6
            Case fAggregateQuantity > 0
                nValue = 1
            Case fAggregateQuantity < 0
                nValue = 2
            Case Else
                nValue = 0
        End Select

        'Check if the position state has changed.
        sKey = oPosition.Symbol & "-" & oPosition.Country
        ' When the cached value equals the new one, the symbol lookup, the write and the refresh
        ' are all skipped.
        If mcolPositionFLValues.Contains(sKey) = True Then
            If DirectCast(mcolPositionFLValues.Item(sKey), Integer) = nValue Then
                Exit Sub
            End If
        End If

        ' The symbol is fetched directly rather than through GetSymbolInfo, so this object is not
        ' cached and is disposed at the end.
        oSymbol = moSignalWatch.GetSymbol(oPosition.Symbol, oPosition.Country)

        If oSymbol Is Nothing Then
            Exit Sub
        End If

        If Not oSymbol Is Nothing Then
            ' The cache is updated only after the symbol has been found and written. If the lookup
            ' fails, the next call tries again.
            oSymbol.SetLong("Pos", nValue)
            'Remember the state have been changed so we won't attempt to update each time a position is modified.
            If mcolPositionFLValues.Contains(sKey) = True Then
                mcolPositionFLValues.Item(sKey) = nValue
            Else
                mcolPositionFLValues.Add(sKey, nValue)
            End If

            RefreshRowFL(oSymbol.Symbol)
            oSymbol.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The time-zone manager comes from the signal watch on every call. Conversion, including
    ''' whether daylight saving applies, is left entirely to that manager.
    ''' </summary>
    Private Function ConvertDate(ByVal dDate As Date, ByVal nTZFrom As enuNSTimeZone, ByVal nTZTo As enuNSTimeZone, ByVal bUseDST As Boolean) As Date Implements IOTUtility.ConvertDate

        Dim oTZMgr As INSTimeZoneMgr

        oTZMgr = moSignalWatch.TimeZoneMgr
        Return oTZMgr.ConvertDate(dDate, nTZFrom, nTZTo, bUseDST)

    End Function

    ''' <summary>
    ''' Whether the broker reconnected or disconnected, the charts are refreshed afterwards.
    ''' </summary>
    Private Sub RelayBrokerConnection(ByVal bConnection As Boolean) Implements IOTUtility.RelayBrokerConnection

        If bConnection Then
            moSignalWatch.BrokerReconnected()
        Else
            moSignalWatch.BrokerDisconnected()
        End If
        moSignalWatch.RefreshCharts()

    End Sub

    Private Function DoBrokerageAgreementCheck() As Boolean Implements IOTUtility.DoBrokerageAgreementCheck
        Return moSignalWatch.DoBrokerageAgreementCheck
    End Function

    ''' <summary>
    ''' Always passes True for the daylight-saving flag, so callers cannot turn it off through this
    ''' method.
    ''' </summary>
    Private Function DateToUniversalTime(ByVal dDate As Date, ByVal nTZFrom As enuNSTimeZone) As Date Implements IOTUtility.DateToUniversalTime
        Dim oTZMgr As INSTimeZoneMgr

        oTZMgr = moSignalWatch.TimeZoneMgr
        Return oTZMgr.ConvertDateToUTC(dDate, nTZFrom, True)

    End Function

    ''' <summary>
    ''' The signal date, entry date, advisor, closest stop and its level come back through the ByRef
    ''' arguments. The Boolean result is passed through from the signal watch unchanged.
    ''' </summary>
    Private Function CurrentOrderDetails(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                         ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef dSignalDate As Date, ByRef dEntryDate As Date, _
                                         ByRef nAdvisor As Integer, ByRef sClosestStop As String, ByRef fClosestStopLevel As Single) As Boolean Implements IOTUtility.CurrentOrderDetails
        Return moSignalWatch.CurrentOrderDetails(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, dSignalDate, dEntryDate, nAdvisor, sClosestStop, fClosestStopLevel)
    End Function

    ''' <summary>
    ''' A native exception accepted by the filter is logged, and then the getter returns False.
    ''' </summary>
    Public ReadOnly Property ProUser() As Boolean Implements IOTUtility.ProUser
        Get
            Dim ex As Exception = Nothing
            Dim sNativeErrStack As String = String.Empty
            Try
                Return goSecurity.AuthorizedPRO()   'Implies server or trader pro
            Catch ex When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the customer number given to the constructor. The try block only wraps the read of
    ''' the field.
    ''' </summary>
    Public ReadOnly Property CustNum() As Int32 Implements IOTUtility.CustNum
        Get
            Dim ex As Exception = Nothing
            Dim sNativeErrStack As String = String.Empty
            Try
                Return mnCustNum
            Catch ex When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrStack)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrStack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' In SimLog mode the lab profile name is returned; every other mode uses the normal profile
    ''' name.
    ''' </summary>
    Private ReadOnly Property ProfileName() As String Implements IOTUtility.ProfileName
        Get
            If moSignalWatch.Mode <> enuMode.SimLog Then
                Return moSignalWatch.ProfileName
            Else
                Return moSignalWatch.NewLabProfileName
            End If
        End Get
    End Property

    ''' <summary>
    ''' True only for Forex and Coin; every other symbol type gives False.
    ''' </summary>
    Private Function IsValidEliteSymbolType(ByVal nSymbolType As enuSymbolType) As Boolean
        Select Case nSymbolType
            Case enuSymbolType.Forex, enuSymbolType.Coin
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
