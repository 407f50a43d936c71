Imports NSTradeProcessorInterface.NSTradeProcessorInterface
Imports ObroVia.modCollections
Imports ObroVia.modConstants
Imports ObroVia.modNSDataProvider
Imports ObroVia.modNSFast
Imports ObroVia.NSSymbolData
Imports ObroVia.modNSTradeStation
Imports ObroVia.NSFastData
Imports ObroVia.NSImportData
Imports ObroVia.modNSOptions
Imports ObroVia.NSOptionData
Imports ObroVia.modNSForexConnect
Imports ObroVia.NSForexData
Imports ObroVia.modNSBarChart
Imports ObroVia.modNSMBTrading
Imports ObroVia.modNSInteractiveBrokers
Imports ObroVia.modNSNirvanaBroker
Imports ObroVia.NSBrokers
Imports ObroVia.modNSBrokerConstants
Imports OTBrokerageEngine2009.modCollections
Imports OTBrokerageEngine2009.GlobalFunctions
Imports OTBrokerageEngine2009.modConstants
Imports OTBrokerageEngine2009.NSImportDataDB
Imports OTBrokerageEngine2009.NSOptionDataDB
Imports OTBrokerageEngine2009.NSSymbolDataDB
Imports OTBrokerageEngine2009.NSSystemUtils
Imports OTBrokerageEngine2009.NSTradeStationDatabaseAccessor
Imports OTBrokerageEngine2009.modNSActivityLog
Imports OTBrokerageEngine2009.modNSDataProviderDB
Imports OTBrokerageEngine2009.modNSFastDB
Imports OTBrokerageEngine2009.modNSOptionsDB
Imports OTBrokerageEngine2009.modNSForexConnectDB
Imports OTBrokerageEngine2009.modNSBarChartDB
Imports OTBrokerageEngine2009.modNSFinancialPortalBrokerageDB
Imports RalviVio.NSDataCache
Imports RalviVio.NSDatabaseAccessor
Imports RalviVio.modNSEODDataDB
Imports BradaTia.modAPI
Imports BradaTia.modDBUtils
Imports BradaTia.modFileUtils
Imports BradaTia.modRTF
Imports BradaTia.modStrings
Imports BradaTia.modTimeUtils
Imports BradaTia.modUtilityMain
Imports OTBrokerageUtility2009.modBrokerageConstants
Imports OTBrokerageUtility2009.CDBUtils
Imports OTMBTrading2009.modNSMBTradingDB
Imports OTInteractiveBrokers2009.modNSInteractiveBrokersDB
Imports OTNirvanaBroker2009.modNSNirvanaBrokerDB
Imports BradaTia
Imports OTInteractiveBrokers2009
Imports OTMBTrading2009
Imports ObroVia
Imports OTNirvanaBroker2009
Imports dao

''' <summary>
''' Receives orders from remote trade-processor clients, scales them to this server's account and
''' places them as market orders through the default broker, while tracking them in the
''' TPServerTrades table. SendOrder only queues work on the CTradeProcessorWorker; ProcessOrder runs
''' later for each queued item. It hops onto the broker's synchronisation form's thread, validates
''' the client and key, resolves the symbol and checks position state, then sizes, logs and places
''' the order. PositionModified reacts to broker position changes by re-attaching an automatic trade
''' plan. Settings and the per-customer user list live in the brokerage database's INI table and are
''' loaded once in the constructor, before the worker exists.
''' </summary>
Friend Class CTradeProcessorServer
    Private moQueue As CTradeProcessorWorker
    Private moOTUtility As IOTUtility
    Private moDataManager As IDataManager
    ''' <summary>
    ''' Users authorised to send orders, keyed by customer number; ValidUser and CalculateSize both
    ''' depend on membership here, so a customer missing from this list is rejected or sized to
    ''' zero.
    ''' </summary>
    Friend mcolUsers As New SortedList(Of Integer, CTradeProcessorUser)    'Key = CustNum

    Private mbEnabled As Boolean = True
    Private mbAllowLongTrades As Boolean = True
    Private mbAllowShortTrades As Boolean = True
    Private mnRoundLotSize As Integer = 1

    ''' <summary>
    ''' Trade plan keys handed to CreateTradePlanAuto in PositionModified, chosen by symbol type:
    ''' forex types use msTPForex, the three futures types use msTPFutures, and everything else uses
    ''' msTPGeneral.
    ''' </summary>
    Private msTPGeneral As String = "Default"
    Private msTPFutures As String = "Default"
    Private msTPForex As String = "Default"

    ''' <summary>
    ''' Server-side account size used as the numerator when scaling client quantities in
    ''' CalculateSize; this initial value is also the fallback LoadSettings passes when the INI has
    ''' no entry.
    ''' </summary>
    Private mdServerAccountSize As Double = 100000

    Private moBrokerDB As Database

    ''' <summary>
    ''' Settings and users are loaded before the worker is created, so by the time any queued order
    ''' can be processed the flags, plan keys and user list are already populated.
    ''' </summary>
    Public Sub New(ByVal oOTUtility As IOTUtility, oDataManager As IDataManager, ByVal oBrokerDB As Database)
        moOTUtility = oOTUtility
        moDataManager = oDataManager
        moBrokerDB = oBrokerDB
        LoadSettings()
        LoadAllUsers()
        moQueue = New CTradeProcessorWorker(True)
    End Sub

    ''' <summary>
    ''' Stops the worker thread before releasing the database reference, so queued orders are not
    ''' processed against a released database.
    ''' </summary>
    Public Sub Dispose()
        moQueue.ThreadStop()
        moBrokerDB = Nothing
    End Sub

    ''' <summary>
    ''' Only enqueues; all validation happens later in ProcessOrder. An order arriving while the
    ''' server is disabled is logged and dropped, not queued, and before the worker exists orders
    ''' are dropped silently.
    ''' </summary>
    Public Sub SendOrder(oInfo As ITradeProcessorClientInfo, sTradePlanKey As String, ByVal oOrder As IOrder)
        If moQueue Is Nothing Then
            Exit Sub
        End If

        If Not mbEnabled Then
            CTradeProcessorWorker.LogTP(oInfo, oOrder, "Ignoring order. TradeProcessor is disabled.")
            Exit Sub
        End If

        moQueue.Add(oInfo, oOrder, sTradePlanKey)
    End Sub

    ''' <summary>
    ''' Rebuilds the automatic trade plan for a position once it has settled. It gives up if the
    ''' position still has open orders, pending buy or sell quantity, or an already active trade
    ''' plan, because a plan attached mid-fill would be based on an incomplete quantity.
    ''' </summary>
    Friend Sub PositionModified(oPosition As IPosition)
        CTradeProcessorWorker.LogTP("Position Modified: " & oPosition.Symbol & " Timeframe: " & oPosition.Periodicity & " " & oPosition.Compression & " Quantities: " & oPosition.AggregateQuantity & " " & oPosition.CloseableQuantity & " " & oPosition.PendingBuyQuantity & " " & oPosition.PendingSellQuantity)

        If goBrokerManager.DefaultBroker.OpenOrderCollection.ContainsOrderEx(oPosition.AccountName, oPosition.Symbol, _
                                                                   oPosition.Country, oPosition.Exchange, _
                                                                   oPosition.SymbolType) Then Exit Sub

        If oPosition.PendingBuyQuantity <> 0 Then Exit Sub
        If oPosition.PendingSellQuantity <> 0 Then Exit Sub

        If goBrokerManager.TradePlanManager.HasActiveTradePlan(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType) Then Exit Sub

        ' The position object itself is switched to daily bars with compression 1, so the data
        ' provider and the plan are always built on daily data, whatever timeframe the position
        ' arrived with.
        oPosition.Periodicity = enuPeriodicity.Daily_1
        oPosition.Compression = 1

        Dim odp As CNSDPBase = moDataManager.GetDP(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType, oPosition.Periodicity, oPosition.Compression)
        If odp Is Nothing Then Exit Sub
        If odp.NumRec <= 0 Then Exit Sub

        ' Anchors the plan at the bar matching the entry date; when no bar matches (negative
        ' result), the last loaded bar is used instead, e.g. with 250 records the plan starts at
        ' bar 249.
        Dim nBar As Integer = odp.FindRecordByDate(oPosition.EntryDate)
        If nBar < 0 Then nBar = odp.NumRec - 1

        ' The stance follows the sign of the closeable quantity: positive means long, negative
        ' means short, and zero passes eUndefined to the plan creation.
        Dim eStance As IOrder.enuOrderAction
        If oPosition.CloseableQuantity > 0 Then
            eStance = IOrder.enuOrderAction.eBuyToOpen
        ElseIf oPosition.CloseableQuantity < 0 Then
            eStance = IOrder.enuOrderAction.eSellShort
        Else
            eStance = IOrder.enuOrderAction.eUndefined
        End If

        Dim sTPKey As String
        Select Case oPosition.SymbolType
            Case enuSymbolType.eForex
                sTPKey = msTPForex
            Case enuSymbolType.eForwardForex
                sTPKey = msTPForex
            Case enuSymbolType.eMiniFutures
                sTPKey = msTPFutures
            Case enuSymbolType.eIndexFutures
                sTPKey = msTPFutures
            Case enuSymbolType.eCommodityFutures
                sTPKey = msTPFutures
            Case Else
                sTPKey = msTPGeneral
        End Select

        ' Any existing plan is removed before the new one is created; a failed unapply is only
        ' logged and creation is still attempted.
        Dim sSTErrorMessage As String
        If Not goBrokerManager.TradePlanManager.UnapplyTradePlan(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType, sSTErrorMessage) Then
            CTradeProcessorWorker.LogTP("An error occurred on symbol '" & oPosition.Symbol & "' while attempting to unapply Trade Plan: " & sSTErrorMessage)
        End If

        If Not goBrokerManager.TradePlanManager.CreateTradePlanAuto(odp, nBar, oPosition.EntryPrice, moOTUtility.ProfileName, sTPKey, oPosition.AccountName, eStance, 0, True, sSTErrorMessage) Then
            CTradeProcessorWorker.LogTP("An error occurred on symbol '" & oPosition.Symbol & "' while attempting to attach Trade Plan: " & sSTErrorMessage)
        End If
    End Sub

    ''' <summary>
    ''' Carries the Retry flag back to the worker. As a class, its field changes reach the caller
    ''' even when ProcessOrder is re-entered through Invoke with an object array, because the same
    ''' instance is shared and never reassigned.
    ''' </summary>
    Friend Class CProcessOrderResult
        Friend Retry As Boolean
    End Class

    Private Delegate Sub DelegateProcessOrder(oInfo As ITradeProcessorClientInfo, sTradePlanKey As String, oOrder As IOrder, ByRef oResult As CProcessOrderResult)
    ''' <summary>
    ''' When called off the synchronisation form's thread, the call is marshalled onto that thread
    ''' with Invoke and re-enters itself; only the Else branch does the work. Retry is set True only
    ''' when the symbol's data is not loaded yet or an unfinished market or pending-new order
    ''' exists. Every other rejection leaves it False, telling the caller the order is final.
    ''' </summary>
    Friend Sub ProcessOrder(oInfo As ITradeProcessorClientInfo, sTradePlanKey As String, oOrder As IOrder, ByRef oResult As CProcessOrderResult)
        If CType(goBrokerManager, CBrokerManager).moThreadSynch.InvokeRequired Then
            Dim oObject As frmThreadSynch = CType(goBrokerManager, CBrokerManager).moThreadSynch
            oObject.Invoke(New DelegateProcessOrder(AddressOf ProcessOrder), New Object() {oInfo, sTradePlanKey, oOrder, oResult})
        Else
            oResult.Retry = False
            Dim bHasPosition As Boolean
            Dim bIsNewTrade As Boolean
            Dim tOrderDetails As IBrokerClient.TypePlaceOrderDetails
            Dim bPlaceOrder As Boolean
            Dim sCancelError As String = ""
            Dim sPlaceError As String
            Dim sAccountName As String = ""
            Dim aOrders() As IOrder = Nothing
            Dim oExistingOrder As IOrder

            Dim tSymbolDetail As INSSymbol

            CTradeProcessorWorker.LogTP(oInfo, oOrder, "Processing Order.")

            ' Checks run cheapest first: user membership, key signature, a positive execution
            ' price, then the long and short trade switches. Each failure logs a reason and
            ' returns without touching the broker.
            If Not ValidUser(oInfo) Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Invalid User.")
                Exit Sub
            End If

            If Not ValidKey(oInfo) Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Invalid Key.")
                Exit Sub
            End If

            If oOrder.ExecutionPrice <= 0 Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Invalid Execution Price: " & oOrder.ExecutionPrice)
                Exit Sub
            End If

            ' The switches only block opening actions: eBuyToOpen when longs are disabled and
            ' eSellShort when shorts are disabled. Closing orders still pass, so existing
            ' positions can always be exited.
            If Not mbAllowLongTrades Then
                If oOrder.OrderAction = IOrder.enuOrderAction.eBuyToOpen Then
                    CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  No new long trades allowed.")
                    Exit Sub
                End If
            End If

            If Not mbAllowShortTrades Then
                If oOrder.OrderAction = IOrder.enuOrderAction.eSellShort Then
                    CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  No new short trades allowed.")
                    Exit Sub
                End If
            End If

            ' The incoming symbol is resolved with country "US" and the order's symbol, country,
            ' exchange and type are overwritten with the resolved values, so every later lookup
            ' uses the canonical identity. The symbol must also be added to the focus list, which
            ' is what makes its data available for the GetDP call below.
            If moOTUtility.GetSymbolInfo(oOrder.Symbol, "US", tSymbolDetail) Then
                oOrder.Symbol = tSymbolDetail.Symbol
                oOrder.Country = tSymbolDetail.Country
                oOrder.Exchange = tSymbolDetail.Exchange
                oOrder.SymbolType = tSymbolDetail.SymbolType

                If Not moOTUtility.EnsureSymbolInFL(tSymbolDetail) Then
                    CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Symbol could not be added to focus list.")
                    Exit Sub
                End If
            Else
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Could not load symbol information.")
                Exit Sub
            End If

            ' No data yet is treated as temporary: the order is halted with Retry set, not
            ' rejected, so it can be tried again once the focus list has loaded the symbol.
            Dim oDP As CNSDPBase = moDataManager.GetDP(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, oOrder.Periodicity, oOrder.Compression)
            If oDP Is Nothing OrElse oDP.NumRec <= 0 Then
                oResult.Retry = True
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order halted.  No data is loaded for symbol yet.")
                Exit Sub
            End If

            If goBrokerManager.DefaultBroker.DefaultAccount IsNot Nothing Then
                sAccountName = goBrokerManager.DefaultBroker.DefaultAccount.AccountName
            Else
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Default account is not set properly.")
                Exit Sub
            End If

            ' A position counts as held if any of its aggregate, closeable, pending buy or pending
            ' sell quantities is non-zero; an entry in the collection with all four at zero counts
            ' as no position.
            If goBrokerManager.DefaultBroker.OpenPositionCollection.ContainsPosition(sAccountName, oOrder.Symbol, _
                        oOrder.Country, oOrder.Exchange, oOrder.SymbolType) Then
                Dim oPosition As IPosition = goBrokerManager.DefaultBroker.OpenPositionCollection.Position(sAccountName, oOrder.Symbol, _
                        oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
                bHasPosition = (oPosition.AggregateQuantity <> 0 OrElse Not oPosition.CloseableQuantity = 0 OrElse Not oPosition.PendingBuyQuantity = 0 OrElse oPosition.PendingSellQuantity <> 0)
            End If

            ' A trade is new when TPServerTrades has no row yet whose TPKey equals the order's
            ' RemoteID. This must run before LogOrder below, which inserts that row; the first
            ' order for a RemoteID is therefore new and later ones are not.
            bIsNewTrade = IsNewTrade(oInfo, oOrder.RemoteID)

            ' Rejects three inconsistent combinations: a new trade that starts with a closing
            ' action (eSell or eBuyToClose), a known trade that sends an opening action
            ' (eBuyToOpen or eSellShort), and a known trade while the server holds no position in
            ' the symbol.
            If (bIsNewTrade AndAlso (oOrder.OrderAction = IOrder.enuOrderAction.eSell OrElse oOrder.OrderAction = IOrder.enuOrderAction.eBuyToClose)) OrElse _
                (Not bIsNewTrade AndAlso (oOrder.OrderAction = IOrder.enuOrderAction.eBuyToOpen OrElse oOrder.OrderAction = IOrder.enuOrderAction.eSellShort)) OrElse _
                (Not bIsNewTrade And Not bHasPosition) _
                Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  Received closing order, while not in a position.")
                Exit Sub
            End If

            ' Existing open orders for the symbol are inspected one by one; if any is a market
            ' order or still pending-new, processing waits for it with Retry set, since the
            ' CancelAllOrders call below would otherwise race an order the broker has not yet
            ' acknowledged.
            If goBrokerManager.DefaultBroker.OpenOrderCollection.ContainsOrderEx(sAccountName, oOrder.Symbol, _
                       oOrder.Country, oOrder.Exchange, oOrder.SymbolType) Then

                aOrders = goBrokerManager.DefaultBroker.OpenOrderCollection.OrdersEx(sAccountName, oOrder.Symbol, _
                        oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
                If aOrders IsNot Nothing AndAlso aOrders.Length > 0 Then
                    For Each oExistingOrder In aOrders
                        If oExistingOrder.OrderType = IOrder.enuOrderType.eMarket OrElse oExistingOrder.OrderEvent = IOrder.enuOrderEvent.ePendingNew Then
                            oResult.Retry = True
                            CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order halted.  Existing order exists and has to process first, will try again later.")
                            Exit Sub
                        End If
                    Next
                End If
            End If

            ' SetOrderDetails copies the account from the incoming order, and the next line
            ' replaces it with the default broker account, so orders are always placed on the
            ' server's own account. Quantity is filled in only after that call.
            SetOrderDetails(oOrder, tOrderDetails)

            tOrderDetails.sAccountName = sAccountName
            tOrderDetails.fQuantity = CalculateSize(oInfo, oOrder)
            tOrderDetails.nShowQuantity = CInt(tOrderDetails.fQuantity)

            ' The trade is logged before the zero-quantity check, so even a rejected zero-size
            ' order leaves a TPServerTrades row, and later orders with the same RemoteID are then
            ' no longer treated as new.
            LogOrder(oInfo, oOrder, tOrderDetails.fQuantity)

            If tOrderDetails.fQuantity <= 0 Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order rejected.  0 shares; OriginalOrderTimeStamp: " & oInfo.TimeStamp & ".")
                Exit Sub
            End If

            ' Any working orders and the active trade plan for the symbol are cleared before the
            ' market order is placed, so the new order is the only one left on the symbol.
            ' Failures of both calls are ignored, sharing sCancelError.
            goBrokerManager.DefaultBroker.CancelAllOrders(sAccountName, oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, sCancelError)

            goBrokerManager.TradePlanManager.UnapplyTradePlan(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType, sCancelError)

            bPlaceOrder = goBrokerManager.DefaultBroker.PlaceOrder(tOrderDetails, sPlaceError)

            CTradeProcessorWorker.LogTP(oInfo, oOrder, "Order placed.  (" & tOrderDetails.fQuantity & " shares): " & bPlaceOrder & "; OriginalOrderTimeStamp: " & oInfo.TimeStamp & ".")
        End If
    End Sub

    ''' <summary>
    ''' Writes the broker's actual fill into the TPServerTrades rows that LogOrder inserted with an
    ''' empty ServerOrderToken, matching by symbol only. Setting the token means the same row is not
    ''' updated again by later fills. An execution date more than two days old is replaced with the
    ''' current time before it is stored.
    ''' </summary>
    Friend Sub LogOrderUpdateFillPrice(oServerOrder As IOrder)
        CTradeProcessorWorker.LogTP(oServerOrder.Symbol & ": " & oServerOrder.ExecutionDate & ", " & oServerOrder.ExecutionPrice & ", " & oServerOrder.Token)

        If oServerOrder.ExecutionDate < Now.AddDays(-2) Then
            oServerOrder.ExecutionDate = Now
        End If

        Dim sSQL As String = "UPDATE [TPServerTrades]" & _
                                " SET [ServerExecutedDate] = '" & DateFormatToUS(oServerOrder.ExecutionDate) & "'" & _
                                ", [ServerFillPrice] = " & NumericToUS(oServerOrder.ExecutionPrice) & _
                                ", [ServerOrderToken] = '" & SQLFixup(oServerOrder.Token) & "'" & _
                                " WHERE [ClientSymbol]='" & SQLFixup(oServerOrder.Symbol) & _
                                "' AND [ServerOrderToken]=''"
        moBrokerDB.Execute(sSQL, RecordsetOptionEnum.dbFailOnError)
    End Sub

    ''' <summary>
    ''' Scales the client's quantity by the user's percentage allocation and by the ratio of server
    ''' to client account size. Example: quantity 200, allocation 25, server size 100000, client
    ''' size 50000 gives 200 × 0.25 × 2 = 100. Returns 0 for an unknown user, for a client size of 1
    ''' or less (which also avoids dividing by zero), or when the user lacks authorisation for the
    ''' symbol's class.
    ''' </summary>
    Private Function CalculateSize(oInfo As ITradeProcessorClientInfo, oOrder As IOrder) As Single
        If Not mcolUsers.ContainsKey(oInfo.CustNum) Then Return 0

        Dim oUser As CTradeProcessorUser = mcolUsers(oInfo.CustNum)

        If oUser.mdClientAccountSize <= 1 Then
            CTradeProcessorWorker.LogTP(oInfo, oOrder, "Invalid client account size")
            Return 0
        End If

        ' Futures, forex and options all share the single mbAuthorizedFutures flag; every other
        ' symbol type is checked against mbAuthorizedStocks.
        If oOrder.SymbolType = enuSymbolType.eCommodityFutures OrElse _
            oOrder.SymbolType = enuSymbolType.eForex OrElse _
            oOrder.SymbolType = enuSymbolType.eForwardForex OrElse _
            oOrder.SymbolType = enuSymbolType.eMiniFutures OrElse _
            oOrder.SymbolType = enuSymbolType.eIndexFutures OrElse _
            oOrder.SymbolType = enuSymbolType.eOption Then
            If Not oUser.mbAuthorizedFutures Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Not authorized for Futures/Forex/Options")
                Return 0
            End If
        Else
            If Not oUser.mbAuthorizedStocks Then
                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Not authorized for Stocks")
                Return 0
            End If
        End If

        Dim dEstimate As Double = oOrder.Quantity * (oUser.mfPercAllocation / 100) * (mdServerAccountSize / oUser.mdClientAccountSize)

        Dim nRetVal As Integer
        ' Stocks are rounded down to whole lots when the lot size exceeds 1, e.g. an estimate of
        ' 250 with lot size 100 gives Fix(2.5) = 2, so 200 shares; an estimate of 99 becomes 0 and
        ' the order is later rejected. Other types are simply truncated toward zero.
        If oOrder.SymbolType = enuSymbolType.eStock AndAlso mnRoundLotSize > 1 Then
            nRetVal = CInt(Fix(dEstimate / mnRoundLotSize)) * mnRoundLotSize
        Else
            nRetVal = CInt(Fix(dEstimate))
        End If

        Return nRetVal
    End Function

    ''' <summary>
    ''' Builds a day market order from the incoming order's fields. On a paper-based broker the stop
    ''' price is set to the client's execution price rather than the order's stop price.
    ''' </summary>
    Private Shared Sub SetOrderDetails(ByVal oOrder As IOrder, ByRef tOrderDetails As IBrokerClient.TypePlaceOrderDetails)
        tOrderDetails.sSymbol = oOrder.Symbol
        tOrderDetails.sAccountName = oOrder.AccountName
        tOrderDetails.nPeriodicity = oOrder.Periodicity
        tOrderDetails.nCompression = oOrder.Compression
        tOrderDetails.nOrderAction = oOrder.OrderAction
        tOrderDetails.nOrderType = IOrder.enuOrderType.eMarket
        tOrderDetails.nOrderTIF = IOrder.enuTimeInForce.eDay
        tOrderDetails.sOrderRoute = oOrder.Route
        tOrderDetails.nShowQuantity = CInt(tOrderDetails.fQuantity)
        tOrderDetails.bStopLoss = oOrder.StopLossType
        tOrderDetails.bAllorNone = False
        tOrderDetails.bTimeTrigger = False
        tOrderDetails.dTriggerTime = Now
        tOrderDetails.dDiscPrice = oOrder.DiscPrice
        tOrderDetails.dLimitPrice = oOrder.LimitPrice
        If goBrokerManager.DefaultBroker.PaperBased Then
            tOrderDetails.dStopPrice = oOrder.ExecutionPrice
        Else
            tOrderDetails.dStopPrice = oOrder.StopPrice
        End If
        tOrderDetails.dTrailOffset = oOrder.TrailOffset
    End Sub

    ''' <summary>
    ''' Verifies the client key against the client's timestamp. The first two characters of the key
    ''' are a numeric seed. The timestamp, converted to UTC, is written as 14 digits
    ''' (yyyyMMddHHmmss), and each digit adds its one-based position in "0123456789" to a running
    ''' checksum (digit 2 adds 3). The checksum is then replaced by (checksum × 3 + seed) mod the
    ''' alphabet length and used to pick the next alphabet character. The expected key is the
    ''' two-digit seed plus those 14 characters and must match exactly. A key shorter than two
    ''' characters or with a non-numeric prefix makes Substring or CInt throw instead of returning
    ''' False.
    ''' </summary>
    Private Function ValidKey(oInfo As ITradeProcessorClientInfo) As Boolean
        Dim sValue As String
        Dim nCheckSum As Integer
        Dim sNum As String
        Dim nSeed As Integer
        Dim vValid As String
        Dim sKey As String
        Dim n As Integer
        Dim dtWhen As Date

        dtWhen = oInfo.TimeStamp.ToUniversalTime()

        vValid = "YOUR_KEY_ALPHABET"
        nCheckSum = 0
        sNum = Format(dtWhen.Year, "0000") & Format(dtWhen.Month, "00") & Format(dtWhen.Day, "00") & Format(dtWhen.Hour, "00") & Format(dtWhen.Minute, "00") & Format(dtWhen.Second, "00")
        nSeed = CInt(oInfo.Key.Substring(0, 2))
        sKey = Format(nSeed, "00")
        For n = 0 To sNum.Length - 1
            sValue = sNum.Substring(n, 1)
            nCheckSum = nCheckSum + InStr("0123456789", sValue)
            If nCheckSum >= 0 Then
                nCheckSum = (nCheckSum * 3 + nSeed) Mod vValid.Length
                sKey = sKey & vValid.Substring(nCheckSum, 1)
            End If
        Next
        Return (sKey = oInfo.Key)
    End Function

    Private Function ValidUser(oInfo As ITradeProcessorClientInfo) As Boolean
        Return mcolUsers.ContainsKey(oInfo.CustNum)
    End Function

    ''' <summary>
    ''' Inserts one TPServerTrades row per processed order with TPKey set to the RemoteID (which
    ''' IsNewTrade later looks up) and an empty ServerOrderToken (which LogOrderUpdateFillPrice
    ''' later fills). Quantities for eSell and eSellShort are stored negated for both client and
    ''' server, so sells appear as negative quantities.
    ''' </summary>
    Private Sub LogOrder(oInfo As ITradeProcessorClientInfo, oOrder As IOrder, fServerQuantity As Single)
        Dim sDescription As String = CTradeProcessorWorker.OrderDescription(oOrder)

        Dim fClientQuantity As Single
        If oOrder.OrderAction = IOrder.enuOrderAction.eSell OrElse oOrder.OrderAction = IOrder.enuOrderAction.eSellShort Then
            fClientQuantity = -oOrder.Quantity
            fServerQuantity = -fServerQuantity
        Else
            fClientQuantity = oOrder.Quantity
        End If

        Dim sSQL As String = "INSERT INTO [TPServerTrades] (" & _
                                "[TPKey], [CustNum], [UserName], [MachineName], " & _
                                "[ClientExecutedDate], [ClientSymbol], [ClientExchange], [ClientSymbolType], " & _
                                "[ClientQuantity], [ClientFillPrice], " & _
                                "[ClientOrderToken], [ClientOrderDescription], " & _
                                "[ServerQuantity], [ServerOrderToken]" & _
                                ") VALUES ('" & _
                                SQLFixup(oOrder.RemoteID) & "', " & _
                                oInfo.CustNum & ", '" & _
                                SQLFixup(oInfo.FullName) & "', '" & _
                                SQLFixup(oInfo.MachineName) & "', '" & _
                                DateFormatToUS(oOrder.ExecutionDate) & "', '" & _
                                SQLFixup(oOrder.Symbol) & "', '" & _
                                SQLFixup(oOrder.Exchange) & "', " & _
                                oOrder.SymbolType & ", " & _
                                NumericToUS(fClientQuantity) & ", " & _
                                NumericToUS(oOrder.ExecutionPrice) & ", '" & _
                                SQLFixup(oOrder.Token) & "', '" & _
                                SQLFixup(sDescription) & "', " & _
                                NumericToUS(fServerQuantity) & ", " & _
                                "'')"
        moBrokerDB.Execute(sSQL, RecordsetOptionEnum.dbFailOnError)
    End Sub

    ''' <summary>
    ''' True when no TPServerTrades row has this TPKey. The forward-only, read-only recordset is
    ''' used only for its EOF flag and is closed before returning.
    ''' </summary>
    Private Function IsNewTrade(oInfo As ITradeProcessorClientInfo, sTPKey As String) As Boolean
        Dim sSQL As String = "SELECT * FROM [TPServerTrades] WHERE [TPKey] = '" & SQLFixup(sTPKey) & "'"

        Dim rs As Recordset = moBrokerDB.OpenRecordset(sSQL, RecordsetTypeEnum.dbOpenForwardOnly, RecordsetOptionEnum.dbReadOnly)
        Dim bEOF As Boolean = rs.EOF
        rs.Close()
        Return bEOF
    End Function

    Friend Sub EditSettings()
        Dim frmSettings As New frmTradeProcessorServer

        frmSettings.Show()
    End Sub

    ''' <summary>
    ''' Reads the user count and the User_0, User_1, … slots from the TradeProcessor section; slots
    ''' with a customer number of zero or less, or whose TradeProcessor_&lt;CustNum&gt; section is
    ''' missing, are skipped. The same customer number in two slots makes SortedList.Add throw.
    ''' </summary>
    Friend Sub LoadAllUsers()
        Dim oIni As CIni
        Dim nNumUsers As Integer
        Dim nUser As Integer
        Dim nCustNum As Integer
        Dim oUser As CTradeProcessorUser

        mcolUsers.Clear()

        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
        nNumUsers = oIni.LoadData("TradeProcessor", "NumUsers", 0)
        For nUser = 0 To nNumUsers - 1
            nCustNum = oIni.LoadData("TradeProcessor", "User_" & nUser, 0)
            If nCustNum > 0 Then
                oUser = LoadUser(oIni, nCustNum)
                If oUser IsNot Nothing Then
                    mcolUsers.Add(nCustNum, oUser)
                End If
            End If
        Next nUser
        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Rewrites the NumUsers count and the User_ slots in ascending customer-number order (the
    ''' SortedList order), renumbering slots from 0, then saves each user's own section.
    ''' </summary>
    Friend Sub SaveAllUsers()
        Dim nUser As Integer
        Dim oIni As CIni
        Dim oUser As CTradeProcessorUser

        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
        oIni.SaveData("TradeProcessor", "NumUsers", mcolUsers.Count)

        For Each oUser In mcolUsers.Values
            oIni.SaveData("TradeProcessor", "User_" & nUser, oUser.mnCustNum)

            SaveUser(oIni, oUser)

            nUser += 1
        Next
        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Convenience overload that opens and disposes its own INI accessor around the shared loader.
    ''' </summary>
    Friend Shared Function LoadUser(nCustNum As Integer) As CTradeProcessorUser
        Dim oIni As CIni
        Dim oRetVal As CTradeProcessorUser = Nothing

        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
        oRetVal = LoadUser(oIni, nCustNum)
        oIni.Dispose()
        Return oRetVal
    End Function

    ''' <summary>
    ''' Returns Nothing when the customer has no TradeProcessor_&lt;CustNum&gt; section; otherwise
    ''' missing keys fall back to an account size of 100000, a 25 percent allocation, stocks
    ''' authorised and futures not authorised.
    ''' </summary>
    Private Shared Function LoadUser(oIni As CIni, nCustNum As Integer) As CTradeProcessorUser
        Dim oUser As CTradeProcessorUser
        Dim sSection As String

        sSection = "TradeProcessor_" & nCustNum.ToString

        If Not oIni.IsExistSection(sSection) Then
            Return Nothing
        End If

        oUser = New CTradeProcessorUser
        oUser.mnCustNum = nCustNum
        oUser.msName = oIni.LoadData(sSection, "Name", "")
        oUser.mdClientAccountSize = oIni.LoadData(sSection, "AccountClientSize", 100000)
        oUser.mfPercAllocation = oIni.LoadData(sSection, "PercAllocation", 25)
        oUser.mbAuthorizedStocks = oIni.LoadData(sSection, "AuthorizedStocks", True)
        oUser.mbAuthorizedFutures = oIni.LoadData(sSection, "AuthorizedFutures", False)

        Return oUser
    End Function

    Friend Sub SaveUser(oUser As CTradeProcessorUser)
        Dim oIni As CIni

        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
        SaveUser(oIni, oUser)
        oIni.Dispose()
    End Sub

    Private Sub SaveUser(oIni As CIni, oUser As CTradeProcessorUser)
        Dim sSection As String

        sSection = "TradeProcessor_" & oUser.mnCustNum.ToString

        oIni.SaveData(sSection, "Name", oUser.msName)
        oIni.SaveData(sSection, "AccountClientSize", oUser.mdClientAccountSize)
        oIni.SaveData(sSection, "PercAllocation", oUser.mfPercAllocation)
        oIni.SaveData(sSection, "AuthorizedStocks", oUser.mbAuthorizedStocks)
        oIni.SaveData(sSection, "AuthorizedFutures", oUser.mbAuthorizedFutures)
    End Sub

    ''' <summary>
    ''' Each key falls back to the field's current value or literal default when absent, so a fresh
    ''' INI table yields trading enabled, both directions allowed, lot size 1, server size 100000
    ''' and "Default" plan keys.
    ''' </summary>
    Private Sub LoadSettings()
        Dim oIni As CIni

        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

        mbAllowLongTrades = oIni.LoadData("TradeProcessor", "AllowLongTrades", True)
        mbAllowShortTrades = oIni.LoadData("TradeProcessor", "AllowShortTrades", True)
        mnRoundLotSize = oIni.LoadData("TradeProcessor", "RoundLotSize", 1)
        mdServerAccountSize = oIni.LoadData("TradeProcessor", "ServerAccountSize", mdServerAccountSize)
        msTPForex = oIni.LoadData("TradeProcessor", "TPForex", msTPForex)
        msTPFutures = oIni.LoadData("TradeProcessor", "TPFutures", msTPFutures)
        msTPGeneral = oIni.LoadData("TradeProcessor", "TPGeneral", msTPGeneral)
        mbEnabled = oIni.LoadData("TradeProcessor", "Enabled", mbEnabled)

        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Always writes all eight settings together, so the property setters below each persist the
    ''' whole set even though only one value changed.
    ''' </summary>
    Private Sub SaveSettings()
        Dim oIni As CIni

        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

        oIni.SaveData("TradeProcessor", "AllowLongTrades", mbAllowLongTrades)
        oIni.SaveData("TradeProcessor", "AllowShortTrades", mbAllowShortTrades)
        oIni.SaveData("TradeProcessor", "RoundLotSize", mnRoundLotSize)
        oIni.SaveData("TradeProcessor", "ServerAccountSize", mdServerAccountSize)
        oIni.SaveData("TradeProcessor", "TPForex", msTPForex)
        oIni.SaveData("TradeProcessor", "TPFutures", msTPFutures)
        oIni.SaveData("TradeProcessor", "TPGeneral", msTPGeneral)
        oIni.SaveData("TradeProcessor", "Enabled", mbEnabled)

        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Like the setters below, writes to storage only when the value actually changes, so assigning
    ''' the current value does not touch the INI table.
    ''' </summary>
    Friend Property Enabled() As Boolean
        Get
            Return mbEnabled
        End Get
        Set(ByVal value As Boolean)
            If mbEnabled <> value Then
                mbEnabled = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property TPGeneral() As String
        Get
            Return msTPGeneral
        End Get
        Set(ByVal value As String)
            If msTPGeneral <> value Then
                msTPGeneral = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property TPFutures() As String
        Get
            Return msTPFutures
        End Get
        Set(ByVal value As String)
            If msTPFutures <> value Then
                msTPFutures = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property TPForex() As String
        Get
            Return msTPForex
        End Get
        Set(ByVal value As String)
            If msTPForex <> value Then
                msTPForex = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property ServerAccountSize() As Double
        Get
            Return mdServerAccountSize
        End Get
        Set(ByVal value As Double)
            If mdServerAccountSize <> value Then
                mdServerAccountSize = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property AllowLongTrades() As Boolean
        Get
            Return mbAllowLongTrades
        End Get
        Set(ByVal value As Boolean)
            If mbAllowLongTrades <> value Then
                mbAllowLongTrades = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property AllowShortTrades() As Boolean
        Get
            Return mbAllowShortTrades
        End Get
        Set(ByVal value As Boolean)
            If mbAllowShortTrades <> value Then
                mbAllowShortTrades = value
                SaveSettings()
            End If
        End Set
    End Property

    Friend Property RoundLotSize() As Integer
        Get
            Return mnRoundLotSize
        End Get
        Set(ByVal value As Integer)
            If mnRoundLotSize <> value Then
                mnRoundLotSize = value
                SaveSettings()
            End If
        End Set
    End Property
End Class
