Option Strict On
Option Explicit On
Imports System
Imports System.Web.Services.Protocols
Imports System.Collections
Imports C1.Win.C1TrueDBGrid
Imports ObroVia
Imports BradaTia
Imports QualeZa.WSFOLIOfn
Imports dao

Friend Class CFOLIOfn
	Implements IDisposable

	'Some constants
	Private Const FOLIOFN_SECT As String = "FolioFN"
	Private Const OPTIONS_SECT As String = "FolioFN Options"
	Private Const INI_ITEM_USERID As String = "UserID"
	Private Const INI_ITEM_PASSWORD As String = "Password"
	Private Const INI_ITEM_SAVE_LOGIN As String = "SaveLogin"
	Private Const INI_ITEM_AUTO_LOGIN As String = "AutomaticLogin"
	Private Const INI_ITEM_DISABLE_PREVIEW As String = "DisableOrderPreview"
	Private Const INI_ITEM_CONN_TIMEOUT As String = "ConnectionTimeout"
	Private Const INI_ITEM_ALL_PERC As String = "DefaultAllocation"
	Private Const INI_ITEM_POLLING As String = "PollingEnabled"
	Private Const INI_ITEM_POLL_INTERVAL As String = "PollingInterval"
	Private Const INI_ITEM_HOLDINGS_SORT As String = "HoldingsSort"
	Private Const INI_ITEM_ORDERS_SORT As String = "OrdersSort"
	Private Const NEW_FOLIO_NUM As String = "NewFolio"
	Private Const NON_FOLIO_HOLDINGS As String = "Non-folio Holdings"

	'Database, table, and query definitions
	Private Const POSITIONS_DB As String = "\Brokerage\Brokerage.otd"
	Private Const POSITIONS_TABLE As String = "FolioPositions"
	Private Const QUERYDEF_INSERT_POSITION As String = "FolioPositions_INSERT_POSITION"
	Private Const QUERYDEF_UPDATE_POSITION As String = "FolioPositions_UPDATE_POSITION"
	Private Const QUERYDEF_UPDATE_POSITIONS As String = "FolioPositions_UPDATE_POSITIONS"
	Private Const QUERYDEF_UPDATE_PURCHASEDATES As String = "FolioPositions_UPDATE_PURCHASEDATES"
	Private Const QUERYDEF_CONVERT_POSITIONS As String = "FolioPositions_CONVERT_POSITIONS"
	Private Const QUERYDEF_BACKUP_TARGETS As String = "FolioPositions_BACKUP_TARGETS"
	Private Const QUERYDEF_REMOVE_POSITION As String = "FolioPositions_REMOVE_POSITION"
	Private Const QUERYDEF_REMOVE_ALL_POSITIONS As String = "FolioPositions_REMOVE_ALL_POSITIONS"
	Private Const QUERYDEF_REMOVE_ALL_POSITIONS_FOLIO As String = "FolioPositions_REMOVE_ALL_POSITIONS_FOLIO"
	Private Const QUERYDEF_REMOVE_ALL_POSITIONS_TYPE As String = "FolioPositions_REMOVE_ALL_POSITIONS_TYPE"

	'Symbol limit for a FOLIOfn order
	Private Const FOLIO_SYMBOL_LIMIT As Int16 = 50
	'Session timeout timer
	Private Const FOLIOFN_SESSION_TIMEOUT As Integer = 300000 '5 minutes

	'Define structure for a FOLIOfn order
	Private Structure TypeFolioOrder

		''' <summary>
		''' fTargetPercent is a fraction (0.05 for 5 percent). fTargetValue and fOrigValue are
		''' dollars, and fTargetWeight is a percent of the summed target values.
		''' </summary>
		Friend sSymbol As String
		Friend sName As String
		Friend sFolioNumber As String
		Friend nAction As enuFolioActions
		Friend fTargetPercent As Single
		Friend fTargetWeight As Single
		Friend fTargetValue As Single
		Friend fOrigValue As Single

	End Structure

	'Enumerate possible errors from ValidateNewFolio()
	Public Enum enuNewFolioErrors
		enuNoError
		enuNameAlreadyInUse
		enuOverAllocated
		enuLackingFunds
	End Enum

	'Enumerate possible errors from ValidateHoldings()
	Public Enum enuFolioHoldingErrors
		enuNoError
		enuOverAllocated
		enuOverSymbolLimit
		enuInvalidTargetPercentage
		enuLackingFunds
	End Enum

	'Enumerate possible actions for holding
	Public Enum enuFolioActions
		''' <summary>
		''' These values are stored as integers in the Action column and in the Position field
		''' of FolioPositions, so renumbering them would change the meaning of saved rows.
		''' </summary>
		enuBuy = 1
		enuSell = 2
		enuSellAll = 3
		enuNoAction = 4
		enuRebalance = 5
	End Enum

	'Enumerate possible folio order status
	Public Enum enuFolioOrderStatus
		enuOrdersNone = 1
		enuOrdersPending = 2
		enuOrdersBeingFilled = 3
		enuOrdersExecuted = 4
	End Enum

	'Creat our event to tell the UI what's going on
	Public Event StatusUpate(ByVal sMsg As String)

	Private msUserID As String = ""
	Private msPassword As String = ""
	Private mbAutoLogin As Boolean
	Private mbSaveLogin As Boolean
	Private mfDefaultTarget As Single
	Private mbLoggedIn As Boolean
	Private mdLastUpdate As DateTime
	Private msLastError As String
	Private mbPollingEnabled As Boolean
	Private mnPollingInterval As Integer
	Private mbPreviewMode As Boolean
	Private msPreviewFileName As String = ""
	Private msINIPath As String = ""
	Private msINITableName As String = ""
	Private msUniqueID As String = ""
	Private msHoldingsSort As String = ""
	Private msOrdersSort As String = ""

	'Init data tables
	Private mdtAccountInfo As DataTable
	Private mdtFolioInfo As DataTable
	Private mdtFolioHoldings As DataTable
	Private mdtFolioOrders As DataTable

	'Session timer
	Private WithEvents moSessionTimer As System.Windows.Forms.Timer

	'Database object
	Private moDatabase As DAO.Database

	'Initialize CIni object
	Private moINI As CIni

	'Web service variable object
	Private moFOLIOfnWS As CFOLIOfnWS

	'Defines connection timeout value
	Private mnConnectionTimeout As Integer

	Public Sub New(ByVal sINIPath As String, ByVal sINITable As String, ByVal sUniqueID As String)

		moINI = New CIni(sINIPath, sINITable)

		'Define connection timeout value
		mnConnectionTimeout = moINI.LoadData(OPTIONS_SECT, INI_ITEM_CONN_TIMEOUT, 10)

		'Pull user preferences and default settings
		msUserID = moINI.LoadData(sUniqueID, INI_ITEM_USERID, "")
		msPassword = moINI.LoadData(sUniqueID, INI_ITEM_PASSWORD, "")
		mbSaveLogin = moINI.LoadData(OPTIONS_SECT, INI_ITEM_SAVE_LOGIN, False)
		mbAutoLogin = moINI.LoadData(OPTIONS_SECT, INI_ITEM_AUTO_LOGIN, False)
		mfDefaultTarget = moINI.LoadData(OPTIONS_SECT, INI_ITEM_ALL_PERC, 3.0F)
		mbPollingEnabled = moINI.LoadData(OPTIONS_SECT, INI_ITEM_POLLING, False)
		mnPollingInterval = moINI.LoadData(OPTIONS_SECT, INI_ITEM_POLL_INTERVAL, 5)
		' The stored setting disables preview, so preview mode is its opposite and is on by
		' default.
		mbPreviewMode = Not moINI.LoadData(OPTIONS_SECT, INI_ITEM_DISABLE_PREVIEW, False)
		msHoldingsSort = moINI.LoadData(OPTIONS_SECT, INI_ITEM_HOLDINGS_SORT, "[Symbol] Asc")
		msOrdersSort = moINI.LoadData(OPTIONS_SECT, INI_ITEM_ORDERS_SORT, "[Symbol] Asc")

		'Set session timeout
		moSessionTimer = New System.Windows.Forms.Timer
		' 300000 ms is five minutes. A Windows Forms timer starts disabled, so this only sets
		' the interval.
		moSessionTimer.Interval = FOLIOFN_SESSION_TIMEOUT

		'Make note of INI path and table passed in
		msINIPath = sINIPath
		msINITableName = sINITable
		msUniqueID = sUniqueID

	End Sub

	'Clean up allocated resources
	Public Sub Dispose() Implements IDisposable.Dispose

		'Close connection to INI file
		If Not moINI Is Nothing Then
			moINI.Dispose()
			moINI = Nothing
		End If

		'Close connection to database
		If Not moDatabase Is Nothing Then
			moDatabase.Close()
			moDatabase = Nothing
		End If

	End Sub

	'Gets everything ready
	Public Function Connect() As Boolean

		' The web service, database and tables must all exist before Login, which uses all
		' three.
		RaiseEvent StatusUpate("Logging into FOLIOfn.")

		'Initialize web service variable
		moFOLIOfnWS = New CFOLIOfnWS(msUserID, msPassword, mnConnectionTimeout, AddressOf WebServiceError)

		'Initialize the positions database
		SetupDatabase()

		'Set up our data tables
		SetupFolioData()

		'Login to FOLIOfn
		mbLoggedIn = Login()
		Return mbLoggedIn

	End Function

	'Creates a new folio
	Public Function CreateNewFolio(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String) As Boolean

		' Two calls are made, first to create the folio and then to place its order. If the
		' second call fails, the folio exists with no order, and the method returns False.
		Dim tOrders() As TypeFolioOrder
		Dim bSuccess As Boolean
		Dim oFolio As folio
		Dim oFolioRequest As New newFolioRequest
		Dim oFolioResponse As newFolioResponse
		Dim oOrderRequest As New placeFolioOrderRequest
		Dim oOrderReponse As placeFolioOrderResponse

		'Raise the status update
		RaiseEvent StatusUpate("Creating new folio under name: " & sFolioName & ".")

		'Setup the newFolioRequest parameters
		oFolioRequest.accountNumber = sAccountNumber
		oFolioRequest.folioName = sFolioName
		oFolioRequest.autoReinvestDividends = False

		'Send our intial request (except order, since it's too large for IE5.2) and check the result
		oFolioResponse = moFOLIOfnWS.NewFolio(oFolioRequest)
		If oFolioResponse Is Nothing Then Return False

		'Make folio object reference
		oFolio = oFolioResponse.folio

		'Recalculate the position values and create order array
		RecalculateHoldings(sAccountNumber, sFolioName, sFolioNumber, tOrders)

		'Setupthe placeFolioOrderRequest parameters
		oOrderRequest.folioOrder = New folioOrderRequest
		oOrderRequest.folioOrder.executionType = folioOrderExecutionType.WINDOW
		' The holdings are read under the folio number passed in, which can be the
		' NEW_FOLIO_NUM placeholder from SaveNewFolio. The order goes to the number the
		' service has just assigned.
		oOrderRequest.folioOrder.folioNumber = oFolio.folioNumber
		oOrderRequest.folioOrder.orderLimitPercent = CDec(10)
		' With orderLimitPercentSpecified False, the XML serializer leaves orderLimitPercent
		' out of the request, so the value above is not sent.
		oOrderRequest.folioOrder.orderLimitPercentSpecified = False

		'The order request is too big for IE 5.2, so submit via WebService
		SetupFolioOrder(tOrders, oOrderRequest.folioOrder)

		'Raise the status update
		RaiseEvent StatusUpate("Placing orders for: " & sFolioName & ".")

		'Place the folio order and check the result
		oOrderReponse = moFOLIOfnWS.PlaceFolioOrder(oOrderRequest)

		'Successful when orders are placed
		If Not oOrderReponse Is Nothing Then bSuccess = oOrderReponse.orderState.Value = orderStateType.PENDING

		Return bSuccess

	End Function

	'Modifies holdings
	Public Function ModifyExistingFolio(ByVal sAccountName As String, ByVal sAccountNumber As String, ByVal sFolioName As String, ByVal sFolioNumber As String) As Boolean

		' Success means the service answered with the order in the PENDING state. Any other
		' state, or no response, returns False.
		Dim tOrders() As TypeFolioOrder
		Dim bSuccess As Boolean
		Dim oOrderRequest As New placeFolioOrderRequest
		Dim oOrderReponse As placeFolioOrderResponse

		'Recalculate the position values and create order array
		RecalculateHoldings(sAccountNumber, sFolioName, sFolioNumber, tOrders)

		'Setup the placeFolioOrderRequest parameters
		oOrderRequest.rejectOnWarnings = True
		oOrderRequest.folioOrder = New folioOrderRequest
		oOrderRequest.folioOrder.executionType = folioOrderExecutionType.WINDOW
		oOrderRequest.folioOrder.folioNumber = sFolioNumber
		' As in CreateNewFolio, this limit is not sent while orderLimitPercentSpecified is
		' False.
		oOrderRequest.folioOrder.orderLimitPercent = CDec(0)
		oOrderRequest.folioOrder.orderLimitPercentSpecified = False

		'The order request is too big for IE 5.2, so submit via WebService
		SetupFolioOrder(tOrders, oOrderRequest.folioOrder)

		'Raise the status update
		RaiseEvent StatusUpate("Placing orders for: " & sFolioName & ".")

		'Place the folio order and check the result
		oOrderReponse = moFOLIOfnWS.PlaceFolioOrder(oOrderRequest)

		'Successful when orders are placed
		If Not oOrderReponse Is Nothing Then bSuccess = oOrderReponse.orderState.Value = orderStateType.PENDING

		Return bSuccess

	End Function

	'Cancels all orders
	Public Function CancelAllOrders(ByVal sAccountNumber As String, ByVal sFolioNumber As String) As Boolean

		' GetOrders adds one row per instrument order, each carrying the folio-level order
		' number. The number on the first row is the only one sent. On success, every order
		' row for the folio is cleared.
		Dim oOrderView As New DataView(mdtFolioOrders)
		Dim bSuccess As Boolean
		Dim oCancelOrderRequest As New cancelFolioOrderRequest
		Dim oCancelOrderResponse As cancelFolioOrderResponse
		Dim sOrderNumber As String

		'Filter to only current order number passed in
		oOrderView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Cancel the orders for this order
		If oOrderView.Count > 0 Then

			sOrderNumber = CStr(oOrderView.Item(0).Item("Order Number"))

			'Raise the status update
			RaiseEvent StatusUpate("Posting order cancellation request for: " & sOrderNumber & ".")

			'Setup the cancelFolioOrderRequest
			oCancelOrderRequest.orderNumber = sOrderNumber

			'Send cancellation request to web service
			oCancelOrderResponse = moFOLIOfnWS.CancelFolioOrder(oCancelOrderRequest)
			If oCancelOrderResponse Is Nothing Then Return False

			'Verify the order was canceled
			bSuccess = oCancelOrderResponse.folioOrderStatus.orderState.Value = orderStateType.CANCELED

			'Remove all orders
			If bSuccess Then ClearDataView(sAccountNumber, sFolioNumber, oOrderView)

		End If

		Return bSuccess

	End Function

	'Gets holdings for a single folio
	Public Function GetHoldings(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String) As Boolean

		' Replaces this folio's holdings with what the service returns, then merges the saved
		' purchase dates and recomputes the percentages. Returns False, leaving the grid
		' untouched, when the service gives no folio.
		Dim oFolios() As folio
		Dim aoHoldings() As holding
		Dim asFolios() As String
		Dim oFolioView As New DataView(mdtFolioHoldings)

		'Get the target folio id
		ReDim asFolios(0)
		asFolios(0) = sFolioNumber

		'Make little note in the status bar
		RaiseEvent StatusUpate("Retrieving holdings for folio: " & sFolioName & ".")

		'Hit for holdings
		oFolios = moFOLIOfnWS.GetFolios(asFolios)
		If oFolios Is Nothing Then Return False

		'Make sure there is new data
		If oFolios.Length <= 0 Then Return False

		'Save away holdings from first folio record
		aoHoldings = oFolios(0).holdings

		'Remove current data set
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"
		' The grid rows are rebuilt from the brokerage data. Actions and targets that were set
		' on them are not copied back here.
		ClearDataView(sAccountNumber, sFolioNumber, oFolioView)

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtFolioHoldings.AcceptChanges()

		'Load holdings first
		AddHoldings(sAccountNumber, sFolioNumber, aoHoldings)

		'Merge with pre-existing data
		FillInPurchaseDates(sAccountNumber, sFolioNumber)

		'Fill in target and current percents
		UpdateFolioHoldingAllocationStats(sAccountNumber, sFolioNumber)

		'Fill in percents and folio value
		UpdateFolioAllocationStats(sAccountNumber)

		'Fill in account market value
		UpdateAccountMarketValue(sAccountNumber)

		'Note current time
		mdLastUpdate = Now

		'Made it
		Return True

	End Function

	'Grabs pending and live orders
	Public Function GetOrders(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String) As Boolean
		' Only instrument orders that are PENDING or LIVE are listed. Completed, canceled and
		' rejected ones are dropped after the table is cleared.
		Dim oOrderView As New DataView(mdtFolioOrders)
		Dim oOrderRD As folioOrderStatus
		Dim oOrderResponse As getFolioOrderStatusResponse
		Dim oOrderRequest As New getFolioOrderStatusRequest
		Dim oRD As instrumentOrderStatus
		Dim sAction As String
		Dim sName As String
		Dim sStatus As String
		Dim sSymbol As String
		Dim sOrderNumber As String
		Dim nTotalPrice As Single

		'Make little note in the status bar
		RaiseEvent StatusUpate("Retrieving pending orders for folio: " & sFolioName & ".")

		'Setup the getFolioOrderStatusRequest
		oOrderRequest.folioNumber = sFolioNumber

		'Get our updated order status
		oOrderResponse = moFOLIOfnWS.GetFolioOrderStatus(oOrderRequest)
		If oOrderResponse Is Nothing Then Return False

		'Clear out our orders table
		ClearDataView(sAccountNumber, sFolioNumber, oOrderView)

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtFolioOrders.AcceptChanges()

		'Iterate through folio orders
		If Not oOrderResponse.folioOrders Is Nothing Then
			If oOrderResponse.folioOrders.Length > 0 Then
				For Each oOrderRD In oOrderResponse.folioOrders

					'Grab info from the folio level
					sOrderNumber = oOrderRD.orderNumber

					If Not oOrderRD.instrumentOrders Is Nothing Then
						If oOrderRD.instrumentOrders.Length > 0 Then
							For Each oRD In oOrderRD.instrumentOrders
								If oRD.instrumentOrderState.Value = orderStateType.PENDING Or oRD.instrumentOrderState.Value = orderStateType.LIVE Then

									'Pull out the latest symbol action and status
									sSymbol = oRD.symbol
									sName = oRD.companyName
									sStatus = OrderStateToString(oRD.instrumentOrderState.Value)
									sAction = OrderActionToString(oRD.intention)

									'Grab total price for this order before we lose it
									nTotalPrice = CType(oRD.amount, Single)

									'Update values on grid
									AddFolioOrder(sAccountNumber, sFolioNumber, sOrderNumber, sSymbol, sStatus, sAction, sName, nTotalPrice)

								End If
							Next
						End If
					End If

				Next
			End If
		End If

		'Note current time
		mdLastUpdate = Now

		'Made it
		Return True

	End Function

	'Gets status of order on a single folio
	Public Function GetFolioOrderStatus(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByRef nOrderStatus As enuFolioOrderStatus) As Boolean

		' nOrderStatus is set only when True is returned. On False, the caller's value is left
		' as it was.
		Dim oFolios() As folio
		Dim asFolios() As String

		ReDim asFolios(0)
		asFolios(0) = sFolioNumber

		'Make little note in the status bar
		RaiseEvent StatusUpate("Getting latest folio order status.")

		'Hit for holdings
		oFolios = moFOLIOfnWS.GetFolios(asFolios)
		If oFolios Is Nothing Then Return False

		'Make sure there is new data
		If oFolios.Length <= 0 Then Return False

		'Determine folio order status of first folio
		nOrderStatus = FolioOrderStatus(oFolios(0))

		'Let the world know we're not busy
		RaiseEvent StatusUpate("Done.")

		'Made it
		Return True

	End Function

	'Updates account information on grid
	Public Function UpdateAccount(ByVal sAccountNumber As String) As Boolean

		' The account must already have a row in mdtAccountInfo, because Item(0) on an empty
		' view throws.
		Dim oView As New DataView(mdtAccountInfo)
		Dim oAcct As account
		Dim oAcctResponse As getAccountResponse
		Dim oAcctRequest As New getAccountRequest

		'Make little note in the status bar
		RaiseEvent StatusUpate("Updating account information.")

		'Setup the getAccountRequest
		oAcctRequest.loginId = msUserID

		'Get our updated account information
		oAcctResponse = moFOLIOfnWS.GetAccount(oAcctRequest)
		If oAcctResponse Is Nothing Then Return False

		'Check for data
		If oAcctResponse.account Is Nothing Then Return False
		If oAcctResponse.account.Length <= 0 Then Return False

		'Pull out our target account
		For Each oAcct In oAcctResponse.account
			If StrComp(oAcct.accountNumber, sAccountNumber, CompareMethod.Text) = 0 Then Exit For
		Next
		If oAcct Is Nothing OrElse StrComp(oAcct.accountNumber, sAccountNumber, CompareMethod.Text) <> 0 Then Return False

		'Update values on accounts grid
		oView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"
		oView.Item(0).Item("Account Name") = oAcct.accountName
		oView.Item(0).Item("Total Cash") = oAcct.cash

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtAccountInfo.AcceptChanges()

		'Made it
		Return True

	End Function

	'Gets updated folio information
	Public Function UpdateFolioByNumber(ByVal sAccountNumber As String, ByVal sFolioNumber As String) As Boolean

		Dim oFolios() As folio
		Dim asFolios() As String
		Dim oFolioView As New DataView(mdtFolioInfo)

		ReDim asFolios(0)
		asFolios(0) = sFolioNumber

		'Make little note in the status bar
		RaiseEvent StatusUpate("Updating folio information.")

		'Hit for holdings
		oFolios = moFOLIOfnWS.GetFolios(asFolios)
		If oFolios Is Nothing Then Return False

		'Make sure there is new data
		If oFolios.Length <= 0 Then Return False

		'Update values on folio info grid
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"
		If oFolioView.Count > 0 Then
			oFolioView.Item(0).Item("Folio Value") = CalculateFolioValue(oFolios(0))
			oFolioView.Item(0).Item("Order Status") = FolioOrderStatus(oFolios(0))
			oFolioView.Item(0).Item("New Folio") = False
		End If

		'Made it
		Return True

	End Function

	'Gets updated folio information
	Public Function UpdateFolioByName(ByVal sAccountNumber As String, ByVal sFolioName As String) As Boolean

		Dim oFolios() As folio
		Dim oFolioView As New DataView(mdtFolioInfo)
		Dim oAcct As account
		Dim oAcctRequest As New getAccountRequest
		Dim oAcctResponse As getAccountResponse
		Dim oFolio As folio

		'Make little note in the status bar
		RaiseEvent StatusUpate("Updating folio information.")

		'Setup the getAccountRequest
		oAcctRequest.loginId = msUserID

		'Get our updated folio information
		oAcctResponse = moFOLIOfnWS.GetAccount(oAcctRequest)
		If oAcctResponse Is Nothing Then Return False

		'Check for data
		If oAcctResponse.account Is Nothing Then Return False
		If oAcctResponse.account.Length <= 0 Then Return False

		'Pull out our target account
		For Each oAcct In oAcctResponse.account
			If StrComp(oAcct.accountNumber, sAccountNumber, CompareMethod.Text) = 0 Then Exit For
		Next
		If oAcct Is Nothing OrElse StrComp(oAcct.accountNumber, sAccountNumber, CompareMethod.Text) <> 0 Then Return False

		'Check for needed data
		If oAcct.folios.folioNumber Is Nothing Then Return False
		If oAcct.folios.folioNumber.Length <= 0 Then Return False

		'Hit for holdings
		oFolios = moFOLIOfnWS.GetFolios(oAcct.folios.folioNumber)
		If oFolios Is Nothing Then Return False
		If oFolios.Length <= 0 Then Return False

		'Pull out our target folio
		For Each oFolio In oFolios
			' The name match ignores case. The grid row is found by name, and then it takes
			' the folio number the service reports.
			If StrComp(oFolio.folioName, sFolioName, CompareMethod.Text) = 0 Then Exit For
		Next
		If oFolio Is Nothing OrElse StrComp(oFolio.folioName, sFolioName, CompareMethod.Text) <> 0 Then Return False

		'Update values on folio info grid
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Name] = '" & modDBUtils.SQLFixup(sFolioName) & "'"
		If oFolioView.Count > 0 Then
			oFolioView.Item(0).Item("Folio Number") = oFolio.folioNumber
			oFolioView.Item(0).Item("Folio Value") = CalculateFolioValue(oFolio)
			oFolioView.Item(0).Item("Order Status") = FolioOrderStatus(oFolio)
			oFolioView.Item(0).Item("New Folio") = False
		End If

		'Made it
		Return True

	End Function

	'Validates if new folio passes criteria
	Public Function ValidateNewFolio(ByVal sAccountNumber As String, ByVal sFolioName As String, ByRef nValidationError As enuNewFolioErrors) As Boolean

		' Checks run in this order: no assets, then name in use, then full allocation. Only
		' the first failure is reported.
		Dim oFolioView As New DataView(mdtFolioInfo)
		Dim fAvailableAssets As Single
		Dim fUsedAllocation As Single

		'Check for lacking funds
		fAvailableAssets = TotalAssets(sAccountNumber)
		If fAvailableAssets = 0 Then
			nValidationError = enuNewFolioErrors.enuLackingFunds
			Return False
		End If

		'Check if new name is already in use
		oFolioView.RowFilter = "[Folio Name] = '" & modDBUtils.SQLFixup(sFolioName) & "'"
		' This filter has no account number, so a name used in any loaded account counts as
		' taken.
		If oFolioView.Count > 0 Then
			nValidationError = enuNewFolioErrors.enuNameAlreadyInUse
			Return False
		End If

		'Check allocation
		fUsedAllocation = PercentageAllocated(sAccountNumber)
		' 100 percent already allocated is enough to refuse, because a new folio would have no
		' room.
		If fUsedAllocation >= 100 Then
			nValidationError = enuNewFolioErrors.enuOverAllocated
			Return False
		End If

		'No errors
		nValidationError = enuNewFolioErrors.enuNoError
		Return True

	End Function

	'Validates if rebalance passes allocation critiria
	Public Function ValidateRebalance(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal oGrid As C1TrueDBGrid, ByVal sHoldingsSort As String, ByVal bAll As Boolean, ByRef fOverage As Single) As Boolean

		' fOverage is set only when False is returned. Selected rows add their target.
		' Unselected No Action rows add their current percent. Other unselected rows still add
		' their target.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nCounter As Integer
		Dim fSum As Single
		Dim sngCurrent As Single
		Dim sngTarget As Single
		Dim nAction As enuFolioActions
		Dim fTotalAllocation As Single
		Dim fAllocationBefore As Single

		'Check allocation before any changes
		fAllocationBefore = PercentageAllocated(sAccountNumber)

		'Mirror the grid
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"
		' Must match the grid's sort, because SelectedRows.IndexOf compares grid row indexes
		' with positions in this view.
		oFolioView.Sort = sHoldingsSort

		'Calculate total allocation with new/buy able actions take into account
		For nCounter = 0 To oFolioView.Count - 1

			'Grab the action, current and target for this row
			nAction = CType(oFolioView(nCounter).Item("Action"), enuFolioActions)
			sngCurrent = CType(oFolioView(nCounter).Item("Current %"), Single)
			sngTarget = CType(oFolioView(nCounter).Item("Target %"), Single)

			' Sell All rows add nothing, since they will leave the folio.
			Select Case nAction
				Case Is <> enuFolioActions.enuSellAll
					If bAll Then

						'Rebalance all chosen if all is selected
						fSum += sngTarget

					ElseIf oGrid.SelectedRows.IndexOf(nCounter) >= 0 Then

						'Add target if this is a targted row
						fSum += sngTarget

					ElseIf nAction = enuFolioActions.enuNoAction Then

						'Add current if this is not selected and a no action symbol
						fSum += sngCurrent

					Else

						'Add targets of other new and buy captured by the grid
						fSum += sngTarget

					End If
			End Select
		Next

		'Consider % allocated before the recalc happened
		fTotalAllocation = CType(Math.Round(fSum + (PercentageAllocated(sAccountNumber) - fAllocationBefore), 2), Single)

		'Check than against the folio target allocation
		If fTotalAllocation > 100 Then
			fOverage = CType(Math.Round(fTotalAllocation - 100, 2), Single)
			Return False
		End If

		'No errors
		Return True

	End Function

	'Validates FOLIO portfolio criteria
	Public Function ValidateHoldings(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByRef fOverage As Single, ByRef nValidationError As enuFolioHoldingErrors) As Boolean

		' Stops at the first failure. fOverage is set only for enuOverAllocated.
		Dim oHoldingsView As New DataView(mdtFolioHoldings)
		Dim nHoldingCount As Integer
		Dim fUsedAllocation As Single

		'Make little note in the status bar
		RaiseEvent StatusUpate("Validating new and existing holdings.")

		'Check for lacking funds
		If TotalAssets(sAccountNumber) = 0 Then
			nValidationError = enuFolioHoldingErrors.enuLackingFunds
			Return False
		End If

		'Check allocation
		fUsedAllocation = PercentageAllocated(sAccountNumber)
		If fUsedAllocation > 100 Then
			fOverage = CType(Math.Round(fUsedAllocation - 100, 2), Single)
			nValidationError = enuFolioHoldingErrors.enuOverAllocated
			Return False
		End If

		'Check folio count limitations
		oHoldingsView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND ([Action] = " & CStr(enuFolioActions.enuBuy) & " OR [Action] = " & CStr(enuFolioActions.enuNoAction) & " OR [Action] = " & CStr(enuFolioActions.enuRebalance) & ")"
		' Buy, No Action and Rebalance rows count toward the limit, and Sell and Sell All rows
		' do not. Exactly FOLIO_SYMBOL_LIMIT rows still passes.
		If oHoldingsView.Count > FOLIO_SYMBOL_LIMIT Then
			nValidationError = enuFolioHoldingErrors.enuOverSymbolLimit
			Return False
		End If

		'Validate target percentages
		For nHoldingCount = 0 To oHoldingsView.Count - 1
			If CType(oHoldingsView.Item(nHoldingCount).Item("Action"), enuFolioActions) <> enuFolioActions.enuNoAction Then
				' The target must be in (0, 100]. No Action rows are exempt, because their
				' target is not used for ordering.
				If CType(oHoldingsView.Item(nHoldingCount).Item("Target %"), Single) <= 0 Or CType(oHoldingsView.Item(nHoldingCount).Item("Target %"), Single) > 100 Then
					nValidationError = enuFolioHoldingErrors.enuInvalidTargetPercentage
					Return False
				End If
			End If
		Next

		'No errors
		nValidationError = enuFolioHoldingErrors.enuNoError
		Return True

	End Function

	'Calculates the total current allocation for a folio
	Public Function ActualAllocation(ByVal sAccountNumber As String, ByVal sFolioNumber As String) As Single

		' Sums the current percent of everything already held. Buy rows are left out because
		' they are not held yet.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nCounter As Integer
		Dim fSum As Single
		Dim nAction As enuFolioActions

		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		For nCounter = 0 To oFolioView.Count - 1
			nAction = CType(oFolioView.Item(nCounter).Item("Action"), enuFolioActions)
			If nAction <> enuFolioActions.enuBuy Then fSum += CType(oFolioView.Item(nCounter).Item("Current %"), Single)
		Next
		Return CType(Math.Round(fSum, 2), Single)

	End Function

	'Calculates the total planned, future allocation for a folio
	Public Function TargetAllocation(ByVal sAccountNumber As String, ByVal sFolioNumber As String) As Single

		' Sums the planned targets. Sell All rows are left out because they will be gone.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nCounter As Integer
		Dim fSum As Single
		Dim nAction As enuFolioActions

		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		For nCounter = 0 To oFolioView.Count - 1
			nAction = CType(oFolioView.Item(nCounter).Item("Action"), enuFolioActions)
			If nAction <> enuFolioActions.enuSellAll Then fSum += CType(oFolioView.Item(nCounter).Item("Target %"), Single)
		Next
		Return CType(Math.Round(fSum, 2), Single)

	End Function

	'Renew target percentages as recalcuation amounts
	Private Function CalculateInvestmentAmount(ByVal atOrders() As TypeFolioOrder) As Single

		' Sum of the dollar targets, rounded to cents. CalculateTargetWeights divides by this,
		' so it is 0 when nothing has a target value.
		Dim nIndex As Integer
		Dim fTotalAmount As Single

		For nIndex = 0 To atOrders.Length - 1
			fTotalAmount += atOrders(nIndex).fTargetValue
		Next
		Return CType(Math.Round(fTotalAmount, 2), Single)

	End Function

	'Test folio holding to see if this is a new symbol addition
	Public Function NewSymbol(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String) As Boolean

		Dim oHoldingsView As New DataView(mdtFolioHoldings)

		oHoldingsView.RowFilter = "[Account Number] = '" & sAccountNumber & "' And [Folio Number] = '" & sFolioNumber & "' And [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"
		' Returns False when the symbol is not in the folio.
		If oHoldingsView.Count > 0 Then Return CType(oHoldingsView(0).Item("New"), Boolean)

	End Function

	'Alters the currently set action for specified holding
	Public Sub SetAction(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String, ByVal sSymbol As String, ByVal nAction As enuFolioActions)

		Dim oHoldingsView As New DataView(mdtFolioHoldings)
		Dim fTarget As Single

		'Make the grid mirror current table
		oHoldingsView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' And [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' And [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

		If oHoldingsView.Count > 0 Then

			'Update the selected row
			oHoldingsView(0).Item("Action") = CInt(nAction)

			'Update underlying table if appropriate (no action and rebalance types are brokerage side only).
			fTarget = CType(oHoldingsView(0).Item("Target %"), Single)
			' UpdatePosition runs an UPDATE, so a holding with no saved row changes on the
			' grid only and nothing is inserted.
			UpdatePosition(sAccountNumber, sFolioNumber, sSymbol, nAction, fTarget, False)

		End If

	End Sub

	'Translates actions on folio to positions in brokerage
	Public Function TranslateActionToPosition(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String) As enuOrderTransactions

		Dim oHoldingsView As New DataView(mdtFolioHoldings)
		Dim nAction As enuFolioActions
		Dim nPosition As enuOrderTransactions

		'Make the grid mirror current table
		oHoldingsView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' And [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' And [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

		If oHoldingsView.Count > 0 Then

			' Every action except Sell All, including No Action and Rebalance, maps to a buy
			' position.
			nAction = CType(oHoldingsView(0).Item("Action"), enuFolioActions)
			If nAction = enuFolioActions.enuSellAll Then
				nPosition = enuOrderTransactions.enuSell
			Else
				nPosition = enuOrderTransactions.enuBuy
			End If

		Else

			'Something else
			nPosition = enuOrderTransactions.enuNoPosition

		End If

		Return nPosition

	End Function

	'Updates target percentage of specified holding
	Public Function UpdateTargetPercentage(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByVal fNewTarget As Single) As Boolean

		' The holding must exist, because Item(0) on an empty view throws. Sell All rows keep
		' their target, and out-of-range values are refused without a change.
		Dim oHoldingsView As New DataView(mdtFolioHoldings)

		oHoldingsView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

		'Make sure target numbers are valid
		If CType(oHoldingsView(0).Item("Action"), enuFolioActions) = enuFolioActions.enuSellAll Or fNewTarget <= 0 Or fNewTarget > 100 Then Return False

		'Update target
		oHoldingsView(0).Item("Target %") = fNewTarget

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtFolioHoldings.AcceptChanges()

		Return True

	End Function

	'Updates target percentages according to the adjuster
	Public Sub UpdateTargetsFromAdjuster(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal oGrid As C1TrueDBGrid, ByVal nNewValue As Integer, ByVal nPreviousValue As Integer, ByVal sHoldingsSort As String)

		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oDataRow As DataRowView
		Dim sSymbol As String
		Dim fPrevTarget As Single
		Dim fNewTarget As Single
		Dim nAction As enuFolioActions
		Dim colSelectedRow As SortedList

		'Create a filtered view of the folio
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Sort it properly
		oFolioView.Sort = sHoldingsSort

		'Get selected row from the grid
		GetSelectedRows(oGrid, oFolioView, colSelectedRow, "Symbol")

		' The slider change is added to each selected target. Going from 10 to 7 turns a
		' target of 4 into 1, and a target of 2 would give -1, which is raised to 1.
		For Each oDataRow In colSelectedRow.Values

			'Get folio info
			sSymbol = CStr(oDataRow("Symbol"))
			nAction = CType(oDataRow("Action"), enuFolioActions)

			'Retrieve previous target
			fPrevTarget = GetTarget(sAccountNumber, sFolioNumber, sSymbol, False)

			'Update the grid
			fNewTarget = CType(oDataRow("Target %"), Single) + (nNewValue - nPreviousValue)

			'Make sure the target is legal.  If not, set to 1.
			If fNewTarget <= 0 Then fNewTarget = 1

			'Update symbol's target % on the grid
			oDataRow.BeginEdit()
			oDataRow("Target %") = fNewTarget
			oDataRow.EndEdit()

		Next

	End Sub

	'Cancel grid edits
	Public Sub CancelEdits(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String, ByVal oGrid As C1TrueDBGrid, ByVal sSort As String)

		' Only selected rows are affected. Buys are removed outright, and any other action
		' goes back to No Action with the target from the backup column, that is, the value
		' from the last BackupTargets or from the insert.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oSelectionView As DataView
		Dim oFolioBackup As DataTable
		Dim sSymbol As String
		Dim fTarget As Single
		Dim nAction As enuFolioActions
		Dim colSelectedRows As SortedList
		Dim oDataRow As DataRowView

		'Make sure rows are selected
		If oGrid.SelectedRows.Count > 0 Then

			'Create a temporary copy of the current table, in its current sort
			oFolioBackup = mdtFolioHoldings.Copy

			'Filter the backup to only the folio number
			oSelectionView = New DataView(oFolioBackup)
			oSelectionView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"
			oSelectionView.Sort = sSort

			'Feed actual folio dataview with sorting too
			oFolioView.Sort = sSort

			'Connect selected rows to grid values
			GetSelectedRows(oGrid, oSelectionView, colSelectedRows, "Symbol")

			'Go through modified entries
			For Each oDataRow In colSelectedRows.Values

				'Get folio info
				sSymbol = CStr(oDataRow("Symbol"))
				nAction = CType(oDataRow("Action"), enuFolioActions)

				'If modifications were for a buy, remove record.  Otherwise, get the backup target and 
				'modify original data with its value.
				If nAction = enuFolioActions.enuBuy Then

					'Remove this verily new position
					RemoveHolding(sAccountNumber, sFolioNumber, sFolioName, sSymbol)

				Else

					'Filter the folio to only current record
					oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

					'Get target first so we can use it to fill in the real record
					fTarget = GetTarget(sAccountNumber, sFolioNumber, sSymbol, True)

					'Update the grid
					oFolioView(0).Item("Action") = CInt(enuFolioActions.enuNoAction)
					' The selection is read from a copy of the table, so deleting and editing
					' rows in mdtFolioHoldings inside this loop does not change the rows still
					' to be visited.
					oFolioView(0).Item("Target %") = fTarget

					UpdatePosition(sAccountNumber, sFolioNumber, sSymbol, enuFolioActions.enuNoAction, fTarget, True)

				End If

			Next

		End If

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtFolioHoldings.AcceptChanges()
		oGrid.Refresh()

	End Sub

	'Save temp folio data
	Public Sub SaveNewFolio(ByVal sAccountNumber As String, ByVal sFolioName As String)

		' The row uses the NEW_FOLIO_NUM placeholder. Because the key is Account Number plus
		' Folio Number, a second unsaved new folio in the same account makes Rows.Add throw.
		Dim oFolioRD As DataRow

		'Set up new record
		oFolioRD = mdtFolioInfo.NewRow

		'Put temp folio data into it
		oFolioRD.Item("Folio Name") = sFolioName
		oFolioRD.Item("Folio Value") = 0.0F
		oFolioRD.Item("Order Status") = enuFolioOrderStatus.enuOrdersNone
		oFolioRD.Item("Account Number") = sAccountNumber
		oFolioRD.Item("Folio Number") = NEW_FOLIO_NUM
		oFolioRD.Item("New Folio") = True

		'Add new folio data to folio grid
		mdtFolioInfo.Rows.Add(oFolioRD)

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtFolioInfo.AcceptChanges()

	End Sub

	'Removes existing new folio
	Public Sub RemoveFolio(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		Dim oFolioView As New DataView(mdtFolioInfo)
		Dim oHoldingsView As New DataView(mdtFolioHoldings)
		Dim sFolioName As String
		Dim sSymbol As String

		'Filter the folio's location on the grid
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & sFolioNumber & "'"

		'Build filter for the holdings grid of targeted folio
		oHoldingsView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & sFolioNumber & "'"

		'Remove all holdings
		If oFolioView.Count > 0 Then

			'Pull out folio name
			sFolioName = CStr(oFolioView.Item(0).Item("Folio Name"))

			' RemoveHolding deletes the first row each time, so the count falls until the
			' folio's holdings are empty.
			Do While oHoldingsView.Count > 0

				'Grab the first holding's information
				sSymbol = CStr(oHoldingsView.Item(0).Item("Symbol"))

				'Remove specific holding
				RemoveHolding(sAccountNumber, sFolioNumber, sFolioName, sSymbol)

			Loop

			'Clear out folios table
			oFolioView.Delete(0)

		End If

		'Remove all saved positions for this account
		RemovePositionsByFolioNum(sFolioNumber, True)

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS, WHICH MAY BE CAUSING PROBLEMS!!!
		mdtFolioInfo.AcceptChanges()
		mdtFolioHoldings.AcceptChanges()

	End Sub

	'Handles actions from the WinFOLIO position column on the grid
	Public Function SetActionFromPosition(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String, ByVal sSymbol As String, ByVal nOldPosition As enuOrderTransactions) As enuOrderTransactions

		' Maps the old position to a new one. An absent holding becomes a default buy at
		' mfDefaultTarget. A buy is removed if it is new, and otherwise becomes Sell All. A
		' sell stays Sell All. Anything else returns to No Action. A missing holding ends as
		' no position.
		Dim bHoldingExists As Boolean
		Dim nNewPosition As enuOrderTransactions
		Dim oSymbol As INSSymbol

		'Create symbol object
		oSymbol = goSymbol.GetSymbol(sSymbol, "US", "", enuSymbolType.enuSymbolTypeStock)

		'Check if the target holding exists
		bHoldingExists = HoldingExists(sAccountNumber, sFolioNumber, sSymbol)

		'Circumvent stupid VB6 select case statement
		If nOldPosition = enuOrderTransactions.enuNoPosition Then

			'Nothing was done previously
			If Not bHoldingExists Then

				'No holding, so consider this a simple new buy
				AddFolioHolding(sAccountNumber, sFolioNumber, sSymbol, oSymbol.GetString("Name"), enuFolioActions.enuBuy, mfDefaultTarget, #1/1/1970#)
				' AddFolioHolding also saves the position and updates the focus list, so this
				' new buy is stored at once.
				nNewPosition = enuOrderTransactions.enuBuy

			Else

				'Holding exists, so just translate the normal way
				nNewPosition = TranslateActionToPosition(sAccountNumber, sFolioNumber, sSymbol)

			End If

		ElseIf nOldPosition = enuOrderTransactions.enuBuy Then

			'This was  a buy before
			If bHoldingExists Then

				'Holding exists
				If NewSymbol(sAccountNumber, sFolioNumber, sSymbol) Then

					'New symbols can be removed outright
					RemoveHolding(sAccountNumber, sFolioNumber, sFolioName, sSymbol)
					nNewPosition = enuOrderTransactions.enuNoPosition

				Else

					'Holding was not new.  Simply sell all it if I can
					SetAction(sAccountNumber, sFolioNumber, sFolioName, sSymbol, enuFolioActions.enuSellAll)
					nNewPosition = enuOrderTransactions.enuSell

				End If

			Else

				'If for some reason, someone sold this side of the buy already, leave it as 
				'is for now.  The new FL entry should fix this when a new sell order is placed.
				nNewPosition = enuOrderTransactions.enuNoPosition

			End If

		ElseIf nOldPosition = enuOrderTransactions.enuSell Then

			'This was a sell before
			If bHoldingExists Then

				'Holding exists, so sell all it if we can
				SetAction(sAccountNumber, sFolioNumber, sFolioName, sSymbol, enuFolioActions.enuSellAll)
				nNewPosition = enuOrderTransactions.enuSell

			Else

				'If for some reason, someone sold this side of the buy already, leave it as 
				'is for now.  The new FL entry should fix this when a new sell order is placed.
				nNewPosition = enuOrderTransactions.enuNoPosition

			End If

		Else

			'This was a no action/recalculate symbol before
			If bHoldingExists Then

				'Holding exists
				SetAction(sAccountNumber, sFolioNumber, sFolioName, sSymbol, enuFolioActions.enuNoAction)
				nNewPosition = enuOrderTransactions.enuNoAction

			Else

				'Holding no longer exists
				nNewPosition = enuOrderTransactions.enuNoPosition

			End If

		End If

		'Clean up symbol information
		oSymbol.Dispose()

		Return nNewPosition

	End Function

	'Retrieve folio positions from db
	Public Sub FillInPositionData(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String)

		' RestoreMissingPositions runs first, so every grid holding has a saved row before the
		' saved rows are read and applied back to the grid.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oFolioRS As Recordset
		Dim fTargetPercent As Single
		Dim nFolioAction As enuFolioActions
		Dim nSymbolType As enuSymbolType
		Dim oSymbol As INSSymbol
		Dim sSymbol As String
		Dim sSQL As String
		Dim dtPurchaseDate As DateTime

		'Make little note in the status bar
		RaiseEvent StatusUpate("Updating position information for folio: " & sFolioName & ".")

		'First we restore any missing positions due to "Delete a Security" from the PM
		RestoreMissingPositions(sAccountNumber, sFolioNumber)

		sSQL = "Select [Symbol], [SymbolType], [Position], [TargetPercentage], [PurchaseDate] From [FolioPositions] Where [AccountNumber] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND " & _
		        "      [FolioNumber] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"
		oFolioRS = moDatabase.OpenRecordset(sSQL, RecordsetTypeEnum.dbOpenForwardOnly)

		Do While Not oFolioRS.EOF

			'Load our variables
			sSymbol = CStr(oFolioRS.Fields("Symbol").Value)
			nSymbolType = CType(oFolioRS.Fields("SymbolType").Value, enuSymbolType)
			nFolioAction = CType(oFolioRS.Fields("Position").Value, enuFolioActions)
			fTargetPercent = CType(oFolioRS.Fields("TargetPercentage").Value, Single)
			If Not IsDBNull(oFolioRS.Fields("PurchaseDate").Value) Then
				dtPurchaseDate = CDate(oFolioRS.Fields("PurchaseDate").Value)
			Else
				dtPurchaseDate = #1/1/1970#
			End If

			'Verify if this records exists in the underlying
			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

			'Grab a new symbol object
			oSymbol = goSymbol.GetSymbol(sSymbol, "US", "", nSymbolType)

			' A saved row with no grid holding is kept only when it is a Buy. Any other saved
			' row is deleted, and its focus list entry is cleared.
			If oFolioView.Count = 0 Then

				'This is not in the underlying. Add it.  It's either a buy or a no action.

				'This is highly abnormal and should not happen (unless there is a program bug).
				If nFolioAction = enuFolioActions.enuBuy Then

					AddFolioHolding(sAccountNumber, sFolioNumber, sSymbol, oSymbol.GetString("Name"), fTargetPercent, 0, 0, 0, 0, 0, dtPurchaseDate, nFolioAction, True)

					'Highlight the FL for this entry
					UpdateFocusList(sSymbol, nFolioAction, True)

				Else

					'Remove the phantom position saved in the db
					RemoveSavedPosition(sAccountNumber, sFolioNumber, sSymbol)

					'Grab rid of the holding in the focus list
					goBrokerComm.SetPositionInFL(sSymbol, enuOrderTransactions.enuNoPosition)

				End If

			Else

				'Mirror the db if the underlying contains it
				If nFolioAction = enuFolioActions.enuBuy Then nFolioAction = enuFolioActions.enuNoAction
				' A saved Buy for a symbol that is already held is shown as No Action.
				oFolioView(0).Item("Action") = nFolioAction
				oFolioView(0).Item("Target %") = fTargetPercent
				oFolioView(0).Item("Purchase Date") = dtPurchaseDate

				'Highlight the FL for this entry
				UpdateFocusList(sSymbol, nFolioAction, True)

			End If

			'Release the symbol object
			oSymbol.Dispose()

			'Moving on
			oFolioRS.MoveNext()

		Loop

		'Release the recordset
		oFolioRS.Close()

	End Sub

	'Restore FOLIOfn positions in db deleted through PositionManager
	Private Sub RestoreMissingPositions(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		' Inserts a No Action row for each grid holding that has no saved row. Existing saved
		' rows are left alone.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nFolioAction As enuFolioActions
		Dim fTargetPercent As Single
		Dim nCounter As Integer
		Dim sSymbol As String
		Dim dtPurchaseDate As DateTime

		'Setup filter
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Go through each row in the folio
		For nCounter = 0 To oFolioView.Count - 1

			'Grab the folio info for this entry
			sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))
			dtPurchaseDate = CDate(oFolioView(nCounter).Item("Purchase Date"))
			fTargetPercent = CType(oFolioView(nCounter).Item("Target %"), Single)

			'Check if the position exists
			If Not PositionExists(sAccountNumber, sFolioNumber, sSymbol, nFolioAction) Then

				'If the folio underlying exists, but the db is not, insert its db equivalent
				SavePosition(sAccountNumber, sFolioNumber, sSymbol, enuFolioActions.enuNoAction, fTargetPercent, dtPurchaseDate, True)

			End If

		Next

	End Sub

	'Retrieve current positions in the folio
	Public Function GetCurrentPositions(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByRef asSymbols() As String, ByRef anPositions() As enuOrderTransactions) As Integer

		' When the folio has no holdings, the arrays are left as they were and 0 is returned.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nHoldingCount As Integer
		Dim nFolioAction As enuFolioActions
		Dim nPosition As enuOrderTransactions
		Dim sSymbol As String
		Dim nCounter As Integer

		'Make a temp view of the holdings
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Determine total count
		nHoldingCount = oFolioView.Count

		'See if there were actually any holdings
		If nHoldingCount > 0 Then

			'Size the result arrays
			ReDim asSymbols(nHoldingCount - 1)
			ReDim anPositions(nHoldingCount - 1)

			'Find our current positions in the folio
			For nCounter = 0 To nHoldingCount - 1

				'Get symbol and action
				sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))
				nFolioAction = CType(oFolioView(nCounter).Item("Action"), enuFolioActions)

				'Make a position out of the folio action
				Select Case nFolioAction
					Case enuFolioActions.enuBuy
						nPosition = enuOrderTransactions.enuBuy
					Case enuFolioActions.enuNoAction
						nPosition = enuOrderTransactions.enuNoAction
					Case enuFolioActions.enuRebalance
						nPosition = enuOrderTransactions.enuNoAction
					Case enuFolioActions.enuSellAll
						nPosition = enuOrderTransactions.enuSell
					Case Else
						nPosition = enuOrderTransactions.enuNoPosition
				End Select

				'Set symbol and position
				asSymbols(nCounter) = sSymbol
				anPositions(nCounter) = nPosition

			Next nCounter

		End If

		'Report our position count
		Return nHoldingCount

	End Function

	'Update the action field for selected rows on the grid and underlying db
	Public Sub UpdateActionsSelected(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String, ByVal oGrid As C1TrueDBGrid, ByVal sHoldingsSort As String, ByVal nNewAction As enuFolioActions, ByVal nExcludedAction As enuFolioActions)

		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim dtPurchaseDate As DateTime
		Dim fTargetPercent As Single
		Dim sSymbol As String
		Dim nCounter As Integer
		Dim nRowNumber As Integer
		Dim nFolioAction As enuFolioActions

		'Make sure holdings view is properly sorted
		oFolioView.Sort = sHoldingsSort

		'Make a temp view of the holdings
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'See if there are rows to change
		If oGrid.SelectedRows.Count > 0 Then

			'Update our selected rows
			For nCounter = 0 To oGrid.SelectedRows.Count - 1

				'Assign target values
				nRowNumber = oGrid.SelectedRows(nCounter)

				'Get action position info
				sSymbol = CStr(oFolioView(nRowNumber).Item("Symbol"))
				' nRowNumber is a grid index into this view, so the sort set above must be the
				' grid's sort.
				fTargetPercent = CType(oFolioView(nRowNumber).Item("Target %"), Single)
				dtPurchaseDate = CDate(oFolioView(nRowNumber).Item("Purchase Date"))
				nFolioAction = CType(oFolioView(nRowNumber).Item("Action"), enuFolioActions)

				'Check if selected row can be swapped out
				If nFolioAction <> nExcludedAction Then

					'Update the row
					oFolioView(nRowNumber).Item("Action") = nNewAction

					'Update db
					If PositionExists(sAccountNumber, sFolioNumber, sSymbol, nFolioAction) Then
						UpdatePosition(sAccountNumber, sFolioNumber, sSymbol, nNewAction, fTargetPercent, True)
					Else
						SavePosition(sAccountNumber, sFolioNumber, sSymbol, nNewAction, fTargetPercent, dtPurchaseDate, True)
					End If

				End If

			Next nCounter

		End If

	End Sub

	'Update action field for folio rows, except an excluded one
	Public Sub UpdateActionsAllExcluded(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal nNewAction As enuFolioActions, ByVal nExcludingAction As enuFolioActions)

		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim dtPurchaseDate As DateTime
		Dim fTargetPercent As Single
		Dim sSymbol As String
		Dim nCounter As Integer
		Dim nFolioAction As enuFolioActions

		'Make a temp view of the holdings
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Update our selected rows
		For nCounter = 0 To oFolioView.Count - 1

			'Get action position info
			sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))
			fTargetPercent = CType(oFolioView(nCounter).Item("Target %"), Single)
			dtPurchaseDate = CDate(oFolioView(nCounter).Item("Purchase Date"))
			nFolioAction = CType(oFolioView(nCounter).Item("Action"), enuFolioActions)

			'Check if selected row can be swapped out
			If nFolioAction <> nExcludingAction Then

				'Update the row
				oFolioView(nCounter).Item("Action") = CInt(nNewAction)

				'Update db
				If PositionExists(sAccountNumber, sFolioNumber, sSymbol, nFolioAction) Then
					UpdatePosition(sAccountNumber, sFolioNumber, sSymbol, nNewAction, fTargetPercent, True)
				Else
					SavePosition(sAccountNumber, sFolioNumber, sSymbol, nNewAction, fTargetPercent, dtPurchaseDate, True)
				End If

			End If

		Next nCounter

	End Sub

	'Update action field for entire folio
	Public Sub UpdateActionsAll(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim sSymbol As String
		Dim fTargetPercent As Single
		Dim nFolioAction As enuFolioActions
		Dim dtPurchaseDate As DateTime
		Dim nCounter As Integer
		Dim nSavedAction As enuFolioActions

		'Make a temp view of the holdings
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Update entire folio
		For nCounter = 0 To oFolioView.Count - 1

			'Get action position info
			sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))
			fTargetPercent = CType(oFolioView(nCounter).Item("Target %"), Single)
			nFolioAction = CType(oFolioView(nCounter).Item("Action"), enuFolioActions)
			dtPurchaseDate = CType(oFolioView(nCounter).Item("Purchase Date"), DateTime)

			' nSavedAction only receives the stored action. The grid's action is what gets
			' written.
			If PositionExists(sAccountNumber, sFolioNumber, sSymbol, nSavedAction) Then
				UpdatePosition(sAccountNumber, sFolioNumber, sSymbol, nFolioAction, fTargetPercent, True)
			Else
				SavePosition(sAccountNumber, sFolioNumber, sSymbol, nFolioAction, fTargetPercent, dtPurchaseDate, True)
			End If

		Next nCounter

	End Sub

	'Save entire allocation map
	Public Sub SaveAllPositions()

		' Writes every holding of every folio to the database, updating rows that exist and
		' inserting those that do not.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oFolioInfoView As New DataView(mdtFolioInfo)
		Dim sSymbol As String
		Dim sFolioNumber As String
		Dim sFolioName As String
		Dim sAccountNumber As String
		Dim fTargetPercent As Single
		Dim nFolioAction As enuFolioActions
		Dim dtPurchaseDate As DateTime
		Dim nFolioCounter As Integer
		Dim nSymbolCounter As Integer
		Dim oOriginalPosition As enuFolioActions

		'Make sure there is no filter on folio info
		oFolioInfoView.RowFilter = ""

		'Sort our info in the correct order
		oFolioInfoView.Sort = "[Folio Name] Asc"

		For nFolioCounter = 0 To oFolioInfoView.Count - 1

			'Get target folio information
			sFolioName = CStr(oFolioInfoView(nFolioCounter).Item("Folio Name"))
			sFolioNumber = CStr(oFolioInfoView(nFolioCounter).Item("Folio Number"))
			sAccountNumber = CStr(oFolioInfoView(nFolioCounter).Item("Account Number"))

			'Make holdings out of we need
			oFolioView.RowFilter = "[Account Number] = '" & sAccountNumber & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

			For nSymbolCounter = 0 To oFolioView.Count - 1

				'Get symbol information
				sSymbol = CStr(oFolioView.Item(nSymbolCounter).Item("Symbol"))
				nFolioAction = CType(oFolioView.Item(nSymbolCounter).Item("Action"), enuFolioActions)
				fTargetPercent = CType(oFolioView.Item(nSymbolCounter).Item("Target %"), Single)
				dtPurchaseDate = CDate(oFolioView.Item(nSymbolCounter).Item("Purchase Date"))

				'Update or insert position info
				If PositionExists(sAccountNumber, sFolioNumber, sSymbol, oOriginalPosition) Then
					UpdatePosition(sAccountNumber, sFolioNumber, sSymbol, nFolioAction, fTargetPercent, True)
				Else
					SavePosition(sAccountNumber, sFolioNumber, sSymbol, nFolioAction, fTargetPercent, dtPurchaseDate, True)
				End If

			Next nSymbolCounter

		Next nFolioCounter

	End Sub

	'Updates position information given selected symbol
	Public Sub UpdatePosition(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByVal nAction As enuFolioActions, ByVal fTarget As Single, ByVal bUpdateFL As Boolean)

		' An UPDATE that matches no row does not raise an error even with dbFailOnError, so a
		' missing saved position is simply not changed.
		Dim oUpdateSavedPosQD As QueryDef

		'Arm the UpdatePosition QueryDef
		oUpdateSavedPosQD = moDatabase.QueryDefs(QUERYDEF_UPDATE_POSITION)
		oUpdateSavedPosQD.Parameters("parSymbol").Value = modDBUtils.SQLFixup(sSymbol)
		oUpdateSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oUpdateSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oUpdateSavedPosQD.Parameters("parPosition").Value = nAction
		oUpdateSavedPosQD.Parameters("parTarget").Value = fTarget

		'Update record
		oUpdateSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Update positions in focus list
		UpdateFocusList(sSymbol, nAction, bUpdateFL)

	End Sub

	'Updates purchase dates
	Public Sub UpdatePurchaseDates(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal dPurchaseDate As DateTime)

		' Only Buy rows get the new date, in both the database and the grid.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oUpdateSavedPosQD As QueryDef
		Dim nCounter As Integer
		Dim sSymbol As String

		'Build filter for the holdings grid of targeted folio
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Arm the update purchase dates QueryDef
		oUpdateSavedPosQD = moDatabase.QueryDefs(QUERYDEF_UPDATE_PURCHASEDATES)

		'Go through every buy and update its purchase date
		For nCounter = 0 To oFolioView.Count - 1

			'Grab the symbol and action for this entry
			If CType(oFolioView(nCounter).Item("Action"), enuFolioActions) = enuFolioActions.enuBuy Then

				'Plop symbol in
				sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))

				'Arm the UpdatePosition QueryDef
				oUpdateSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
				oUpdateSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
				oUpdateSavedPosQD.Parameters("parSymbol").Value = sSymbol
				oUpdateSavedPosQD.Parameters("parPurchaseDate").Value = dPurchaseDate

				'Update record
				oUpdateSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

				'Update mdtFolioHoldings
				oFolioView(nCounter).Item("Purchase Date") = dPurchaseDate

			End If

		Next nCounter

	End Sub

	'Saves a position for a symbol in FOLIOfn by updating or adding a symbol
	Public Sub SavePosition(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByVal nAction As enuFolioActions, ByVal fTarget As Single, ByVal dPurchaseDate As DateTime, ByVal bUpdateFL As Boolean)

		' The old row is deleted first, so the insert never leaves two rows for one account,
		' folio and symbol. TargetPercentageSaved starts equal to the target, so cancelling
		' edits on a new row restores its first target.
		Dim oSaveSavedPosQD As QueryDef
		Dim oSymbol As INSSymbol

		'Grab a new symbol object
		oSymbol = goSymbol.GetSymbol(sSymbol, "US", "", enuSymbolType.enuSymbolTypeStock)

		'Remove any duplicates
		RemoveSavedPosition(sAccountNumber, sFolioNumber, sSymbol)

		'Arm the UpdatePosition QueryDefs
		oSaveSavedPosQD = moDatabase.QueryDefs(QUERYDEF_INSERT_POSITION)

		'Update saved position in folio positions underlying
		oSaveSavedPosQD.Parameters("parSymbol").Value = modDBUtils.SQLFixup(sSymbol)
		oSaveSavedPosQD.Parameters("parCountry").Value = modDBUtils.SQLFixup(oSymbol.Country)
		oSaveSavedPosQD.Parameters("parExchange").Value = modDBUtils.SQLFixup(oSymbol.Exchange)
		oSaveSavedPosQD.Parameters("parSymbolType").Value = goSymbol.SymbolType
		oSaveSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oSaveSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oSaveSavedPosQD.Parameters("parPosition").Value = nAction
		oSaveSavedPosQD.Parameters("parTarget").Value = fTarget
		oSaveSavedPosQD.Parameters("parTargetSaved").Value = fTarget
		oSaveSavedPosQD.Parameters("parPurchaseDate").Value = dPurchaseDate

		'Save record
		oSaveSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Release the symbol object
		oSymbol.Dispose()

		'Update positions in focus list
		UpdateFocusList(sSymbol, nAction, bUpdateFL)

	End Sub

	'Deletes holdings as a whole
	Public Sub RemoveHoldings(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		Dim oFolioView As New DataView(mdtFolioHoldings)

		'Clear out holdings on the grid
		ClearDataView(sAccountNumber, sFolioNumber, oFolioView)

		'THIS WILL PREVENT .ACCEPTCHANGES FROM CHOKING ON "DELETED" HANGOVERS WHICH MAY BE CAUSING PROBLEMS!
		mdtFolioHoldings.AcceptChanges()
	End Sub

	'Removes one holding from the portfolio
	Public Sub RemoveHolding(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sFolioName As String, ByVal sSymbol As String)

		' The grid row and the saved row are both removed, and the focus list entry goes back
		' to no position.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oDeleteSavedPosQD As QueryDef

		'Make the grid mirror current table
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' And [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' And [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

		'Remove limbs from the fruit tree of wonder
		If oFolioView.Count > 0 Then oFolioView.Delete(0)

		'Also drop any sell orders due since this was a new symbol
		oDeleteSavedPosQD = moDatabase.QueryDefs(QUERYDEF_REMOVE_POSITION)
		oDeleteSavedPosQD.Parameters("parSymbol").Value = modDBUtils.SQLFixup(sSymbol)
		oDeleteSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oDeleteSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oDeleteSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Make this removed back into a no position in the focus list
		goBrokerComm.SetPositionInFL(sSymbol, enuOrderTransactions.enuNoPosition)

	End Sub

	'Removes one saved position
	Public Sub RemoveSavedPosition(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String)

		Dim oDeleteSavedPosQD As QueryDef

		'Remove limbs from the fruit tree of wonder
		oDeleteSavedPosQD = moDatabase.QueryDefs(QUERYDEF_REMOVE_POSITION)
		oDeleteSavedPosQD.Parameters("parSymbol").Value = modDBUtils.SQLFixup(sSymbol)
		oDeleteSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oDeleteSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oDeleteSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Make this removed back into a no position in the focus list
		goBrokerComm.SetPositionInFL(sSymbol, enuOrderTransactions.enuNoPosition)

	End Sub

	'Resets the position allocations properly
	Public Sub ResetPositions(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		'Kill all buys
		RemovePositionsByType(sAccountNumber, sFolioNumber, enuFolioActions.enuBuy, True)

		'Convert the rebalance and sell all positions to no action 
		ConvertPositions(sAccountNumber, sFolioNumber, enuFolioActions.enuRebalance, enuFolioActions.enuNoAction)
		' Works on the database only. The grid rows keep their actions until they are loaded
		' again.
		ConvertPositions(sAccountNumber, sFolioNumber, enuFolioActions.enuSellAll, enuFolioActions.enuNoAction)

	End Sub

	'Remove ALL saved positions for this account
	Public Sub RemoveAllSavedPositions(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal bResetFL As Boolean)

		' The focus list is reset only for symbols still on the grid for this folio. Saved
		' rows with no grid holding are deleted without touching the focus list.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oDeleteAllSavedPosQD As QueryDef
		Dim sSymbol As String
		Dim nCounter As Integer

		'Remove limbs from the fruit tree of wonder
		oDeleteAllSavedPosQD = moDatabase.QueryDefs(QUERYDEF_REMOVE_ALL_POSITIONS)
		oDeleteAllSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oDeleteAllSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oDeleteAllSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Reset the Focus list
		If bResetFL Then

			'Get all current symbols on the grid
			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

			'Check for successful state
			If oFolioView.Count = 0 Then Exit Sub

			For nCounter = 0 To oFolioView.Count - 1

				sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))

				'Make now-obsolete positions back into "no position" symbols in the focus list
				goBrokerComm.SetPositionInFL(sSymbol, enuOrderTransactions.enuNoPosition)

			Next

		End If

	End Sub

	'Remove ALL saved positions by a given action
	Public Sub RemovePositionsByType(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal nAction As enuFolioActions, ByVal bResetFL As Boolean)

		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oDeleteAllSavedPosQD As QueryDef
		Dim sSymbol As String
		Dim nCounter As Integer

		'Remove limbs from the fruit tree of wonder
		oDeleteAllSavedPosQD = moDatabase.QueryDefs(QUERYDEF_REMOVE_ALL_POSITIONS_TYPE)
		oDeleteAllSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oDeleteAllSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oDeleteAllSavedPosQD.Parameters("parPosition").Value = nAction
		oDeleteAllSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Reset the Focus list
		If bResetFL Then

			'Get all current symbols on the grid
			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

			'Check for successful state
			If oFolioView.Count = 0 Then Exit Sub

			For nCounter = 0 To oFolioView.Count - 1

				sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))

				'Make now-obsolete positions back into "no position" symbols in the focus list
				goBrokerComm.SetPositionInFL(sSymbol, enuOrderTransactions.enuNoPosition)

			Next

		End If

	End Sub

	'Remove ALL saved positions for a given folio number
	Public Sub RemovePositionsByFolioNum(ByVal sFolioNumber As String, ByVal bResetFL As Boolean)

		' The delete query has no account number, so this folio number's rows are removed in
		' every account.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim oDeleteAllSavedPosQD As QueryDef
		Dim sSymbol As String
		Dim nCounter As Integer

		'Remove limbs from the fruit tree of wonder
		oDeleteAllSavedPosQD = moDatabase.QueryDefs(QUERYDEF_REMOVE_ALL_POSITIONS_FOLIO)
		oDeleteAllSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oDeleteAllSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

		'Reset the Focus list
		If bResetFL Then

			'Get all current symbols on the grid
			oFolioView.RowFilter = "[Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

			'Check for successful state
			If oFolioView.Count = 0 Then Exit Sub

			For nCounter = 0 To oFolioView.Count - 1

				sSymbol = CStr(oFolioView(nCounter).Item("Symbol"))

				'Make now-obsolete positions back into "no position" symbols in the focus list
				goBrokerComm.SetPositionInFL(sSymbol, enuOrderTransactions.enuNoPosition)

			Next

		End If

	End Sub

	'Calculate investment amount for new symbol
	Public Function CalculateInvestment(ByVal fTargetPercentage As Single, ByVal sAccountNumber As String) As Single

		' For example, a 3 percent target on 20000 of total assets gives 600.
		Return (fTargetPercentage / 100) * TotalAssets(sAccountNumber)

	End Function

	'Backup the targets in the db
	Private Sub BackupTargets()

		Dim oBackupTargetsQD As QueryDef

		oBackupTargetsQD = moDatabase.QueryDefs(QUERYDEF_BACKUP_TARGETS)
		oBackupTargetsQD.Execute(RecordsetOptionEnum.dbFailOnError)

	End Sub

	'Change positions allocation number
	Public Sub TransferPositions(ByVal sAccountNumber As String, ByVal sOldFolioNumber As String, ByVal sNewFolioNumber As String)

		' Moves every saved row of the account from the old folio number to the new one,
		' keeping targets and actions.
		Dim oSaveSavedPosQD As QueryDef

		'Arm the UpdatePositions QueryDefs
		oSaveSavedPosQD = moDatabase.QueryDefs(QUERYDEF_UPDATE_POSITIONS)
		oSaveSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oSaveSavedPosQD.Parameters("parOldFolioNumber").Value = modDBUtils.SQLFixup(sOldFolioNumber)
		oSaveSavedPosQD.Parameters("parNewFolioNumber").Value = modDBUtils.SQLFixup(sNewFolioNumber)

		'Update saved positions records
		oSaveSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

	End Sub

	'Converts positions to a target position in the database
	Public Sub ConvertPositions(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal nOldAction As enuFolioActions, ByVal nNewAction As enuFolioActions)

		Dim oSaveSavedPosQD As QueryDef

		'Arm the ConvertPositions QueryDefs
		oSaveSavedPosQD = moDatabase.QueryDefs(QUERYDEF_CONVERT_POSITIONS)
		oSaveSavedPosQD.Parameters("parAccountNumber").Value = modDBUtils.SQLFixup(sAccountNumber)
		oSaveSavedPosQD.Parameters("parFolioNumber").Value = modDBUtils.SQLFixup(sFolioNumber)
		oSaveSavedPosQD.Parameters("parOldPosition").Value = nOldAction
		oSaveSavedPosQD.Parameters("parNewPosition").Value = nNewAction

		'Update saved positions records
		oSaveSavedPosQD.Execute(RecordsetOptionEnum.dbFailOnError)

	End Sub

	Public Sub ResetError()

		goMouse.Reset()
		msLastError = ""

	End Sub

	Public ReadOnly Property AccountInfoDataTable() As DataTable
		Get
			Return mdtAccountInfo
		End Get
	End Property

	Public ReadOnly Property FolioInfoDataTable() As DataTable
		Get
			Return mdtFolioInfo
		End Get
	End Property

	Public ReadOnly Property FolioHoldingsDataTable() As DataTable
		Get
			Return mdtFolioHoldings
		End Get
	End Property

	Public ReadOnly Property FolioOrdersDataTable() As DataTable
		Get
			Return mdtFolioOrders
		End Get
	End Property

	Public Property AutoLogin() As Boolean
		Get
			Return mbAutoLogin
		End Get
		Set(ByVal Value As Boolean)
			mbAutoLogin = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_AUTO_LOGIN, mbAutoLogin)
		End Set
	End Property

	Public Property SaveLogin() As Boolean
		Get
			Return mbSaveLogin
		End Get
		Set(ByVal Value As Boolean)
			mbSaveLogin = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_SAVE_LOGIN, mbSaveLogin)
		End Set
	End Property

	Public Property PollingEnabled() As Boolean
		Get
			Return mbPollingEnabled
		End Get
		Set(ByVal Value As Boolean)
			mbPollingEnabled = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_POLLING, mbPollingEnabled)
		End Set
	End Property

	Public Property PollingInterval() As Integer
		Get
			Return mnPollingInterval
		End Get
		Set(ByVal Value As Integer)
			mnPollingInterval = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_POLL_INTERVAL, mnPollingInterval)
		End Set
	End Property

	Public Property DefaultTarget() As Single
		Get
			Return mfDefaultTarget
		End Get
		Set(ByVal Value As Single)
			mfDefaultTarget = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_ALL_PERC, mfDefaultTarget)
		End Set
	End Property

	Public Property HoldingsSort() As String
		Get
			Return msHoldingsSort
		End Get
		Set(ByVal Value As String)
			msHoldingsSort = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_HOLDINGS_SORT, msHoldingsSort)
		End Set
	End Property

	Public Property OrdersSort() As String
		Get
			Return msOrdersSort
		End Get
		Set(ByVal Value As String)
			msOrdersSort = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_ORDERS_SORT, msOrdersSort)
		End Set
	End Property

	Public ReadOnly Property LoggedIn() As Boolean
		Get
			Return mbLoggedIn
		End Get
	End Property

	Public ReadOnly Property LastUpdate() As DateTime
		Get
			Return mdLastUpdate
		End Get
	End Property

	Public Property ConnectionTimeout() As Integer
		Get
			Return mnConnectionTimeout
		End Get
		Set(Value As Integer)
			mnConnectionTimeout = Value
			moINI.SaveData(OPTIONS_SECT, INI_ITEM_CONN_TIMEOUT, mnConnectionTimeout)
		End Set
	End Property

	Public ReadOnly Property FolioSymbolLimit() As Integer
		Get
			Return FOLIO_SYMBOL_LIMIT
		End Get
	End Property

	Public ReadOnly Property LastError() As String
		Get
			Return msLastError
		End Get
	End Property

	Public Property UserID() As String
		Get
			Return msUserID
		End Get
		Set(ByVal Value As String)
			msUserID = Value
			moINI.SaveData(msUniqueID, INI_ITEM_USERID, msUserID)
		End Set
	End Property

	Public Property Password() As String
		Get
			Return msPassword
		End Get
		Set(ByVal Value As String)
			msPassword = Value
			' The password is written only when SaveLogin is on. Otherwise it is kept in
			' memory only.
			If mbSaveLogin Then moINI.SaveData(msUniqueID, INI_ITEM_PASSWORD, msPassword)

		End Set
	End Property

	Public ReadOnly Property NewFolioNumber() As String
		Get
			Return NEW_FOLIO_NUM
		End Get
	End Property

	'Get account name for a given account number
	Default Public ReadOnly Property AccountName(ByVal sAccountNumber As String) As String
		Get

			Dim oAccountView As New DataView(mdtAccountInfo)

			oAccountView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			If oAccountView.Count > 0 Then
				AccountName = CStr(oAccountView(0).Item("Account Name"))
			Else
				AccountName = ""
			End If

		End Get
	End Property

	'See if a given symbol exists in the trade activity by using a search index
	Public ReadOnly Property HoldingExists(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String) As Boolean
		Get

			Dim oFolioView As New DataView(mdtFolioHoldings)

			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

			Return CBool(oFolioView.Count > 0)

		End Get
	End Property

	'Count the securities in a folio that are not being sold off entirely
	Public ReadOnly Property ActiveSecurities(ByVal sAccountNumber As String, ByVal sFolioNumber As String) As Integer
		Get

			Dim oFolioView As New DataView(mdtFolioHoldings)

			'Make the grid mirror current table
			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND [Action] <> " & CStr(enuFolioActions.enuSellAll)
			ActiveSecurities = oFolioView.Count

		End Get
	End Property

	'Returns total cash in account
	Public ReadOnly Property TotalCash(ByVal sAccountNumber As String) As Single
		Get

			Dim oAccountView As New DataView(mdtAccountInfo)

			oAccountView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			If oAccountView.Count > 0 Then
				TotalCash = CType(oAccountView(0).Item("Total Cash"), Single)
			Else
				TotalCash = 0
			End If

		End Get
	End Property

	'Returns total invested amount in account
	Public ReadOnly Property TotalInvested(ByVal sAccountNumber As String) As Single
		Get

			' Invested is the total value minus cash, so 20000 total with 5000 cash gives
			' 15000.
			Dim oAccountView As New DataView(mdtAccountInfo)
			Dim fCash As Single
			Dim fTotal As Single

			oAccountView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			If oAccountView.Count > 0 Then
				fCash = CType(oAccountView(0).Item("Total Cash"), Single)
				fTotal = CType(oAccountView(0).Item("Total Value"), Single)
			Else
				fCash = 0
				fTotal = 0
			End If

			'Calculate total investment in folios
			TotalInvested = CType(Math.Round(fTotal - fCash, 2), Single)

		End Get
	End Property

	'Returns total asset amount in account
	Public ReadOnly Property TotalAssets(ByVal sAccountNumber As String) As Single
		Get

			Dim oAccountView As New DataView(mdtAccountInfo)

			oAccountView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			If oAccountView.Count > 0 Then
				TotalAssets = CType(oAccountView(0).Item("Total Value"), Single)
			Else
				TotalAssets = 0
			End If

		End Get
	End Property

	'Calculates the percentage value of cash in the account
	Public ReadOnly Property PercentageCash(ByVal sAccountNumber As String) As Single
		Get
			Dim fCash As Single
			Dim fInvested As Single

			fCash = TotalCash(sAccountNumber)
			fInvested = TotalInvested(sAccountNumber)

			' cash + invested equals the total value, so this is cash over total: 2000 of
			' 10000 gives 20. A zero total gives NaN rather than an exception.
			PercentageCash = CType(Math.Round(((fCash / (fCash + fInvested)) * 100), 2), Single)

		End Get
	End Property

	'Calculate the percentage of cash and holdings combined
	Public ReadOnly Property PercentageAllocated(ByVal sAccountNumber As String) As Single
		Get

			' No Action rows count their current percent. Buy, Sell and Rebalance rows count
			' their target. Sell All rows count nothing. For example, No Action at 10 current
			' and a Buy at 5 target give 15.
			Dim oFolioView As New DataView(mdtFolioHoldings)
			Dim nCounter As Integer
			Dim fCurrentPercent As Single
			Dim fTargetPercent As Single
			Dim fSum As Single
			Dim nAction As enuFolioActions

			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			For nCounter = 0 To oFolioView.Count - 1
				nAction = CType(oFolioView(nCounter).Item("Action"), enuFolioActions)
				fCurrentPercent = CType(oFolioView(nCounter).Item("Current %"), Single)
				fTargetPercent = CType(oFolioView(nCounter).Item("Target %"), Single)

				If nAction <> enuFolioActions.enuSellAll Then
					If nAction = enuFolioActions.enuNoAction Then
						fSum = fSum + fCurrentPercent
					Else
						fSum = fSum + fTargetPercent
					End If
				End If
			Next
			PercentageAllocated = CType(Math.Round(fSum, 2), Single)

		End Get
	End Property

	'Calculates the percentage allocated in a single folio
	Public ReadOnly Property PercentageAllocated(ByVal sAccountNumber As String, ByVal sFolioNumber As String) As Single
		Get

			Dim oFolioView As New DataView(mdtFolioHoldings)
			Dim nCounter As Integer
			Dim fCurrentPercent As Single
			Dim fTargetPercent As Single
			Dim fSum As Single
			Dim nAction As enuFolioActions

			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

			For nCounter = 0 To oFolioView.Count - 1
				nAction = CType(oFolioView(nCounter).Item("Action"), enuFolioActions)
				fCurrentPercent = CType(oFolioView(nCounter).Item("Current %"), Single)
				fTargetPercent = CType(oFolioView(nCounter).Item("Target %"), Single)

				If nAction <> enuFolioActions.enuSellAll Then
					If nAction = enuFolioActions.enuNoAction Then
						fSum = fSum + fCurrentPercent
					Else
						fSum = fSum + fTargetPercent
					End If
				End If
			Next
			PercentageAllocated = CType(Math.Round(fSum, 2), Single)

		End Get
	End Property

	'Calculates total folio value
	Private Function CalculateFolioValue(ByVal oFolio As folio) As Single

		' Returns 0 when the folio has no holdings.
		Dim nIndex As Integer
		Dim fCurrentFolioValue As Single

		If Not oFolio.holdings Is Nothing Then
			If oFolio.holdings.Length > 0 Then
				For nIndex = 0 To oFolio.holdings.Length - 1
					fCurrentFolioValue += CType(oFolio.holdings(nIndex).price * oFolio.holdings(nIndex).quantity, Single)
				Next
				Return fCurrentFolioValue
			End If
		End If

	End Function

	'Grabs the top status of a folio's 
	Private Function FolioOrderStatus(ByVal oFolio As folio) As enuFolioOrderStatus

		' The first order that is PENDING or LIVE decides the status. Anything else gives
		' enuOrdersNone, and this function never returns enuOrdersExecuted.
		Dim oOrderStatusRequest As New getFolioOrderStatusRequest
		Dim oOrderStatusResponse As getFolioOrderStatusResponse
		Dim oOrder As folioOrderStatus

		'Setup the getFolioOrderStatusRequest
		oOrderStatusRequest.folioNumber = oFolio.folioNumber

		'Get our updated order status
		oOrderStatusResponse = moFOLIOfnWS.GetFolioOrderStatus(oOrderStatusRequest)
		If oOrderStatusResponse Is Nothing Then Return enuFolioOrderStatus.enuOrdersNone

		'Check for data
		If Not oOrderStatusResponse.folioOrders Is Nothing Then
			If oOrderStatusResponse.folioOrders.Length > 0 Then

				For Each oOrder In oOrderStatusResponse.folioOrders
					Select Case oOrder.orderState.Value

						Case orderStateType.PENDING

							'This is the top status
							FolioOrderStatus = enuFolioOrderStatus.enuOrdersPending
							Exit Function

						Case orderStateType.LIVE

							'This is the top status
							FolioOrderStatus = enuFolioOrderStatus.enuOrdersBeingFilled
							Exit Function

					End Select
				Next

			End If
		End If

		'No orders or orders on hold, per se
		FolioOrderStatus = enuFolioOrderStatus.enuOrdersNone

	End Function

	'Translate the order status argument to understandible text
	Private Function OrderStateToString(ByVal nOrderState As orderStateType) As String

		Select Case nOrderState

			Case orderStateType.CANCELED
				Return "Canceled"

			Case orderStateType.COMPLETE
				Return "Complete"

			Case orderStateType.ERROR
				Return "Error"

			Case orderStateType.LIVE
				Return "Live"

			Case orderStateType.NEW
				Return "New"

			Case orderStateType.PENDING
				Return "Pending"

			Case orderStateType.REJECTED
				Return "Rejected"

			Case Else
				Return "Unknown"

		End Select

	End Function

	'Translate the order action argument to understandible text
	Private Function OrderActionToString(ByVal nOrderAction As orderIntention) As String

		Select Case nOrderAction

			Case orderIntention.BUY_TO_OPEN
				Return "Buy"

			Case orderIntention.SELL_TO_CLOSE
				Return "Sell"

			Case Else
				Return "Unknown"

		End Select

	End Function

	'Login to user account
	Private Function Login() As Boolean

		' Order matters here. The folios must be loaded before FillInFolioInfo can match saved
		' positions to them, and BackupTargets runs last so the saved copy of the targets also
		' covers rows that RestoreMissingPositions inserts.
		Dim nAccounts As Integer
		Dim oAcctRequest As New getAccountRequest
		Dim oAcctResponse As getAccountResponse

		'RaiseEvent StatusUpate that we're logging in
		RaiseEvent StatusUpate("Loading accounts.")

		'setup the getAccountRequest
		oAcctRequest.loginId = msUserID

		'Get the initial account info
		oAcctResponse = moFOLIOfnWS.GetAccount(oAcctRequest)
		If oAcctResponse Is Nothing Then Return False

		'Add users accounts to account grid
		If Not oAcctResponse.account Is Nothing Then

			'Add accounts to account grid
			AddAccounts(oAcctResponse.account)

			'Fetch the account folios for this user
			For nAccounts = 0 To oAcctResponse.account.Length - 1
				' One account without folios makes GetFolios return False, and that fails the
				' whole login, not only that account.
				If Not GetFolios(oAcctResponse.account(nAccounts)) Then Return False
			Next

		Else

			'No account information returned
			Return False

		End If

		'Fill in position information for all folios
		FillInFolioInfo()

		'Backup targets right off the bat.  This should mean we have valid FOLIOfn login
		'information and the database is set up okay.
		BackupTargets()

		'Note current time
		mdLastUpdate = Now

		'Login process complete
		Return True

	End Function

	'Fill in accounts into table
	Private Sub AddAccounts(ByVal aoAccounts() As account)

		Dim oAcct As account
		Dim oAccountRD As DataRow

		'Put accounts in account grid
		If Not aoAccounts Is Nothing Then
			If aoAccounts.Length > 0 Then

				For Each oAcct In aoAccounts

					'Set up new record
					oAccountRD = mdtAccountInfo.NewRow

					'Put accounts in temp records
					oAccountRD.Item("Account Name") = oAcct.accountName
					oAccountRD.Item("Account Number") = oAcct.accountNumber
					oAccountRD.Item("Total Cash") = oAcct.cash
					' Total Value stays 0 until UpdateAccountMarketValue adds cash and
					' holdings. TotalAssets reads this column, so percentage work before then
					' is skipped.
					oAccountRD.Item("Total Value") = 0

					'Add new records to grid
					mdtAccountInfo.Rows.Add(oAccountRD)

				Next

			End If
		End If

	End Sub

	'Grab all folios and assoc. holdings for given account
	Private Function GetFolios(ByVal oAccount As account) As Boolean

		' During login this runs before the account's Total Value is known, because
		' AddAccounts sets it to 0 and UpdateAccountMarketValue runs only at the end of this
		' method. The two stats calls in the loop therefore exit at once, and FillInFolioInfo
		' repeats them once the total is set.
		Dim oFolioResponse() As folio
		Dim oFolio As folio
		Dim oNewFolio As DataRow

		'Check if there is anything to process
		If oAccount.folios.folioNumber Is Nothing Then Return False
		If oAccount.folios.folioNumber.Length <= 0 Then Return False

		'RaiseEvent StatusUpate that we're logging in
		RaiseEvent StatusUpate("Loading folios.")

		'Get the initial folio info
		oFolioResponse = moFOLIOfnWS.GetFolios(oAccount.folios.folioNumber)
		If oFolioResponse Is Nothing Then Return False

		'Add users folios to folio grid
		If oFolioResponse.Length > 0 Then

			'Iterate through folios
			For Each oFolio In oFolioResponse

				'Check for undesired "name" (result of bug in webservice, I think...)
				If StrComp(oFolio.folioName, NON_FOLIO_HOLDINGS, CompareMethod.Text) = 0 Then Continue For

				'Set up new record
				oNewFolio = mdtFolioInfo.NewRow

				'Add holding information to grid and merge
				oNewFolio.Item("Folio Name") = oFolio.folioName
				oNewFolio.Item("Folio Value") = CalculateFolioValue(oFolio)
				oNewFolio.Item("Order Status") = FolioOrderStatus(oFolio)
				oNewFolio.Item("Account Number") = oFolio.accountNumber
				oNewFolio.Item("Folio Number") = oFolio.folioNumber
				oNewFolio.Item("New Folio") = False

				'Add new record to grid
				mdtFolioInfo.Rows.Add(oNewFolio)

				'Add pending orders and live orders
				If Not GetOrders(oFolio.accountNumber, oFolio.folioNumber, oFolio.folioName) Then Return False

				'Add holdings for each folio
				AddHoldings(oFolio.accountNumber, oFolio.folioNumber, oFolio.holdings)

				'Fill in purchase dates portfolio management-saved folios
				FillInPurchaseDates(oFolio.accountNumber, oFolio.folioNumber)

				'Fill in target and current percents
				UpdateFolioHoldingAllocationStats(oFolio.accountNumber, oFolio.folioNumber)

				'Fill in percents and folio value
				UpdateFolioAllocationStats(oFolio.accountNumber)

			Next

		Else

			'No folios were returned
			Return False

		End If

		'Fill in folio market values
		UpdateAccountMarketValue(oAccount.accountNumber)

		'Report success
		Return True

	End Function

	'Add the holdings to the table
	Private Sub AddHoldings(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal aoHoldings() As holding)

		' Brokerage holdings arrive with target 0, and UpdateFolioHoldingAllocationStats later
		' sets their target to their current percent. They also get No Action, New set to
		' False and the 1/1/1970 date, which this class uses whenever no purchase date is
		' known.
		Dim oHolding As holding

		If aoHoldings IsNot Nothing Then
			If aoHoldings.Length > 0 Then

				For Each oHolding In aoHoldings

					'Add holding information to grid
					AddFolioHolding(sAccountNumber, sFolioNumber, oHolding.symbol, oHolding.companyName, 0, 0, CType(oHolding.quantity, Single), CType(oHolding.price, Single), CType(oHolding.weight, Single), CType(oHolding.costBasis, Single), #1/1/1970#, enuFolioActions.enuNoAction, False)

				Next

			End If
		End If

	End Sub

	'Fill in various information for folios
	Private Sub FillInFolioInfo()

		' This repeats the percentage updates from GetFolios. By now UpdateAccountMarketValue
		' has set each account's Total Value, so TotalAssets is no longer 0 and the stats are
		' really computed.
		Dim oFolioView As New DataView(mdtFolioInfo)
		Dim nFolioCnt As Integer
		Dim nAccountCnt As Integer
		Dim sFolioName As String
		Dim sFolioNumber As String
		Dim sAccountNumber As String

		'Go through each account
		For nAccountCnt = 0 To mdtAccountInfo.Rows.Count - 1

			'Get the account number
			sAccountNumber = CStr(mdtAccountInfo.Rows(nAccountCnt).Item("Account Number"))

			'View folio of active account
			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			'Go thorough each folio and fill in the price database information
			For nFolioCnt = 0 To oFolioView.Count - 1

				'Gather necessary information
				sFolioName = CStr(oFolioView.Item(nFolioCnt).Item("Folio Name"))
				sFolioNumber = CStr(oFolioView.Item(nFolioCnt).Item("Folio Number"))

				'Fill in DB position info
				FillInPositionData(sAccountNumber, sFolioNumber, sFolioName)

				'Fill in target and current percents
				UpdateFolioHoldingAllocationStats(sAccountNumber, sFolioNumber)

				'Fill in percents and folio value
				UpdateFolioAllocationStats(sAccountNumber)

			Next nFolioCnt

		Next nAccountCnt

	End Sub

	'Get selected grid rows for C1TrueDBGrid
	Private Sub GetSelectedRows(ByVal oGrid As C1TrueDBGrid, ByVal dvDataView As DataView, ByRef colSelectedRows As SortedList, ByVal sField As String)

		' SelectedRows holds grid row indexes, so dvDataView must have the same filter and
		' sort as the grid for an index to reach the same record. The SortedList is keyed on
		' sField, so callers get the rows in key order, not grid order. A repeated key makes
		' Add throw.
		Dim nCounter As Integer
		Dim nRow As Integer

		'Listen to the grid
		colSelectedRows = New SortedList
		For nCounter = 0 To oGrid.SelectedRows.Count - 1
			nRow = oGrid.SelectedRows(nCounter)
			colSelectedRows.Add(dvDataView(nRow).Item(sField), dvDataView(nRow))
		Next

	End Sub

	'Highlight the focus list
	Private Sub UpdateFocusList(ByVal sSymbol As String, ByVal nAction As enuFolioActions, ByVal bUpdateFL As Boolean)

		' When bUpdateFL is False, the focus list is not touched.
		Dim nPosition As enuOrderTransactions

		'Append position action on grid
		If bUpdateFL Then

			If nAction = enuFolioActions.enuSellAll Then
				nPosition = enuOrderTransactions.enuSell
			ElseIf nAction = enuFolioActions.enuBuy Then
				nPosition = enuOrderTransactions.enuBuy
			ElseIf nAction = enuFolioActions.enuNoAction Or nAction = enuFolioActions.enuRebalance Then
				nPosition = enuOrderTransactions.enuNoAction
			End If

			goBrokerComm.SetPositionInFL(sSymbol, nPosition)

		End If

	End Sub

	'Calculate the folio's actual individual allocation
	Private Sub UpdateFolioAllocationStats(ByVal sAccountNumber As String)

		' Sets Asset % on every folio row through ActualAllocation. Skipped while the
		' account's total is 0.
		Dim nCounter As Integer

		'Get account section total
		If TotalAssets(sAccountNumber) <= 0 Then Exit Sub

		'Concat avg total cash to overall list
		For nCounter = 0 To mdtFolioInfo.Rows.Count - 1
			If StrComp(CStr(mdtFolioInfo.Rows(nCounter).Item("Account Number")), sAccountNumber, CompareMethod.Text) = 0 Then mdtFolioInfo.Rows(nCounter).Item("Asset %") = ActualAllocation(sAccountNumber, CStr(mdtFolioInfo.Rows(nCounter).Item("Folio Number")))
		Next

	End Sub

	'Calculate the percent of a folio currently invested in a symbol
	Private Sub UpdateFolioHoldingAllocationStats(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nFolioTotal As Single
		Dim nSymbolValue As Single
		Dim nCurrentPercent As Single
		Dim nHoldingCount As Integer

		'Get account section total
		nFolioTotal = TotalAssets(sAccountNumber)
		If nFolioTotal <= 0 Then Exit Sub

		'Create a temporary DV
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Add in symbol percentages for each holding in the account
		For nHoldingCount = 0 To oFolioView.Count - 1

			'Get symbol value and calculate current percent
			nSymbolValue = CType(oFolioView.Item(nHoldingCount).Item("Total Value"), Single)
			' Percent of the whole account, not of the folio: 1500 of 30000 gives 5.00.
			nCurrentPercent = CType(Math.Round((nSymbolValue / nFolioTotal) * 100, 2), Single)

			'For a newly-added stock, insert a target % that is equal to its current percent
			If CType(oFolioView.Item(nHoldingCount).Item("Target %"), Single) = 0 Then oFolioView.Item(nHoldingCount).Item("Target %") = nCurrentPercent

			'Elsewise, just set the current percent to the current percentage
			oFolioView.Item(nHoldingCount).Item("Current %") = nCurrentPercent

		Next nHoldingCount

	End Sub

	'Translates a string to a position
	Public Function TranslateStringToFolioAction(ByVal sAction As String) As enuFolioActions

		Select Case sAction.ToUpper

			Case "BUY"
				Return enuFolioActions.enuBuy

			Case "SELL"
				Return enuFolioActions.enuSell

			Case "SELL ALL"
				Return enuFolioActions.enuSellAll

			Case "NO ACTION"
				Return enuFolioActions.enuNoAction

			Case "RECALCULATE"
				Return enuFolioActions.enuRebalance

			Case Else
				Return enuFolioActions.enuNoAction

		End Select

	End Function

	'Translates a position to a string
	Public Function TranslateFolioActionToString(ByVal nAction As enuFolioActions) As String

		Select Case nAction

			Case enuFolioActions.enuBuy
				Return "Buy"

			Case enuFolioActions.enuSell
				Return "Sell"

			Case enuFolioActions.enuSellAll
				Return "Sell All"

			Case enuFolioActions.enuNoAction
				Return "No Action"

			Case enuFolioActions.enuRebalance
				Return "Recalculation"

			Case Else
				Return "Action is unknown!"

		End Select

	End Function

	'Send the actual folio order
	Private Sub SetupFolioOrder(ByVal atOrders() As TypeFolioOrder, ByVal oOrderRequest As folioOrderRequest)

		' Runs after SetupOrderPositions, so every row that was Buy or Rebalance is already
		' Buy, Sell or No Action. Amounts are in dollars and each instrument order carries
		' quantity 0.
		Dim fSymbolAmount As Single
		Dim nSymbol As Integer
		Dim nAction As enuFolioActions
		Dim nOrderIntention As orderIntention
		Dim nFolioOrderCount As Integer
		Dim oInstrumentOrderRequest As instrumentOrderRequest
		Dim oOrderType As New marketOrderType
		Dim sSymbol As String

		For nSymbol = 0 To atOrders.Length - 1

			'Grab some simple information
			sSymbol = atOrders(nSymbol).sSymbol
			nAction = atOrders(nSymbol).nAction

			'Create array of symbol amounts that need to be traded.
			Select Case nAction

				Case enuFolioActions.enuBuy
					' Only the difference is bought. A target of 1000.00 against a current
					' value of 750.00 sends a buy of 250.00.
					fSymbolAmount = CType(Math.Round(atOrders(nSymbol).fTargetValue - atOrders(nSymbol).fOrigValue, 2), Single)
					nOrderIntention = orderIntention.BUY_TO_OPEN

				Case enuFolioActions.enuSell
					fSymbolAmount = CType(Math.Round(atOrders(nSymbol).fOrigValue - atOrders(nSymbol).fTargetValue, 2), Single)
					nOrderIntention = orderIntention.SELL_TO_CLOSE

				Case enuFolioActions.enuSellAll

					'Liquidate the whole holding
					fSymbolAmount = atOrders(nSymbol).fOrigValue
					nOrderIntention = orderIntention.SELL_ALL

				Case enuFolioActions.enuNoAction

					'Don't do a thing;
					fSymbolAmount = 0

				' Exit Sub ends the whole request build at this row, so any later rows are
				' left out of the order.
				Case enuFolioActions.enuRebalance

					'Mind bending nonsense
					Exit Sub

				Case Else
					Exit Sub

			End Select

			' Zero and negative amounts are skipped. A rounding gap such as 1000.004 against
			' 1000.00 rounds to 0.00, so no order of a few cents is sent.
			If fSymbolAmount > 0 Then

				'Setup account instruments
				oInstrumentOrderRequest = New instrumentOrderRequest
				oInstrumentOrderRequest.amount = CDec(fSymbolAmount)
				oInstrumentOrderRequest.intention = nOrderIntention
				oInstrumentOrderRequest.orderType = oOrderType
				oInstrumentOrderRequest.symbol = sSymbol
				oInstrumentOrderRequest.quantity = CDec(0)
				With oOrderRequest
					' The array grows by one slot per instrument that is actually sent. If no
					' amount is above 0, instrumentOrders stays as it was.
					ReDim Preserve .instrumentOrders(nFolioOrderCount)
				End With
				oOrderRequest.instrumentOrders(nFolioOrderCount) = oInstrumentOrderRequest
				nFolioOrderCount = nFolioOrderCount + 1

			End If

		Next

	End Sub

	'Recalculates target holdings and puts result in array
	Private Sub RecalculateHoldings(ByVal sAccountNumber As String, ByVal sFolioName As String, ByVal sFolioNumber As String, ByRef atOrders() As TypeFolioOrder)

		' The folio must have at least one holding row. With none, atOrders stays Nothing, and
		' the Length calls in SellAllOnly and the later helpers need an array.
		Dim oFolioView As New DataView(mdtFolioHoldings)
		Dim nTargetCount As Integer
		Dim nCount As Integer

		'Let them know what's going on
		RaiseEvent StatusUpate("Recalculating holdings for: " & sFolioName)

		'Make a temp view of the holdings
		oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		'Order the amounts in descending order so orders are balanced correctly (setting symbol to buy all might throw the equation off)
		oFolioView.Sort = "[Target %] Desc"

		'Build structure for creation of folio orders
		For nCount = 0 To oFolioView.Count - 1

			'Increase the size of our symbol array
			ReDim Preserve atOrders(nTargetCount)

			'Load symbol array
			atOrders(nTargetCount).sSymbol = CStr(oFolioView(nCount).Item("Symbol"))
			atOrders(nTargetCount).sName = CStr(IIf(IsDBNull(oFolioView(nCount).Item("Name")), "", oFolioView(nCount).Item("Name")))
			' Target % is stored as a fraction rounded to four places: 12.5 becomes 0.125. It
			' is multiplied back by 100 when written to the database just below.
			atOrders(nTargetCount).fTargetPercent = CType(Math.Round(CType(oFolioView(nCount).Item("Target %"), Single) / 100, 4), Single)
			atOrders(nTargetCount).nAction = CType(oFolioView(nCount).Item("Action"), enuFolioActions)
			atOrders(nTargetCount).fOrigValue = CType(oFolioView(nCount).Item("Total Value"), Single)
			atOrders(nTargetCount).sFolioNumber = CStr(oFolioView(nCount).Item("Folio Number"))

			'Update position information for this position
			UpdatePosition(sAccountNumber, sFolioNumber, atOrders(nTargetCount).sSymbol, atOrders(nTargetCount).nAction, atOrders(nTargetCount).fTargetPercent * 100, True)

			'Count another symbol
			nTargetCount = nTargetCount + 1

		Next

		'Make sure the funds are intended to go to a buy order
		If Not SellAllOnly(atOrders) Then

			'Calculate order amount
			DisperseFunds(atOrders, TotalAssets(sAccountNumber))

			'Calculate target weight
			CalculateTargetWeights(atOrders, CalculateInvestmentAmount(atOrders))

		End If

		'Determine inner order positions
		SetupOrderPositions(atOrders)

	End Sub

	'Checks to make sure we're only selling in this folio
	Private Function SellAllOnly(ByVal atOrders() As TypeFolioOrder) As Boolean

		' True when every row is No Action or Sell All, and also for an empty array. In that
		' case no funds are spread and the target weights are not calculated.
		Dim nCounter As Integer

		For nCounter = 0 To atOrders.Length - 1
			If atOrders(nCounter).nAction <> enuFolioActions.enuNoAction And atOrders(nCounter).nAction <> enuFolioActions.enuSellAll Then Return False
		Next
		Return True

	End Function

	'Disperse total investment amongst individual amount to be put in each symbol
	Private Sub DisperseFunds(ByVal atOrders() As TypeFolioOrder, ByVal fAmountToDisperse As Single)

		' atOrders is passed ByVal, but an array is a reference type, so the values set on its
		' elements reach the caller's array. Target percents apply to the whole account's
		' assets, not to the folio: 0.05 of 40000 gives a target value of 2000.00.
		Dim nCount As Integer
		Dim fAmountPerSymbol As Single

		'Loop through each symbol
		For nCount = 0 To atOrders.Length - 1

			'Explicity force files target allocation to the current target value
			If atOrders(nCount).nAction <> enuFolioActions.enuNoAction And atOrders(nCount).nAction <> enuFolioActions.enuSellAll Then

				'Calculate disperse amount
				fAmountPerSymbol = CType(atOrders(nCount).fTargetPercent * fAmountToDisperse, Single)
				' Rows with No Action or Sell All keep a target value of 0. This is never read
				' for them, because SetupFolioOrder uses fOrigValue for Sell All and sends
				' nothing for No Action.
				atOrders(nCount).fTargetValue = CType(Math.Round(fAmountPerSymbol, 2), Single)

			End If

		Next nCount

	End Sub

	'Calculates target weights for positions
	Private Sub CalculateTargetWeights(ByRef atOrders() As TypeFolioOrder, ByVal fFolioValue As Single)

		' Weights are each order's share of the sum of target values, not of the account.
		' Three equal targets of 500 give 33.33 each, a sum of 99.99 and an error of -0.01.
		' The first order with the lowest target percent gets it back and becomes 33.34, so
		' the weights total exactly 100.
		Dim nIndex As Integer
		Dim fSum As Single
		Dim fError As Single
		Dim fLowestTargetPercent As Single

		'Find the lowest targeted symbol so we can adjust the weight
		fLowestTargetPercent = GetLowestTargetPercent(atOrders)

		'Calculate individual weights and get sum
		For nIndex = 0 To atOrders.Length - 1
			' If every target value is 0, fFolioValue is 0. Single division then gives NaN or
			' infinity instead of raising an exception.
			atOrders(nIndex).fTargetWeight = CType(Math.Round(atOrders(nIndex).fTargetValue / fFolioValue * 100, 2), Single)
			fSum = CType(Math.Round(fSum + atOrders(nIndex).fTargetWeight, 2), Single)
		Next

		'Adjust the lowest targeted symbol to make sure we total 100%
		fError = CType(Math.Round(fSum - 100, 2), Single)
		' Only one order absorbs the rounding error. It is the first one whose fTargetPercent
		' equals the lowest, because of the Exit For.
		If fError <> 0 Then
			For nIndex = 0 To atOrders.Length - 1
				If atOrders(nIndex).fTargetPercent = fLowestTargetPercent Then
					If fError > 0 Then
						atOrders(nIndex).fTargetWeight = CType(Math.Round(atOrders(nIndex).fTargetWeight - fError, 2), Single)
					Else
						atOrders(nIndex).fTargetWeight = CType(Math.Round(atOrders(nIndex).fTargetWeight + System.Math.Abs(fError), 2), Single)
					End If
					Exit For
				End If
			Next
		End If

	End Sub

	'Checks for buys/sells
	Private Sub SetupOrderPositions(ByRef atOrders() As TypeFolioOrder)

		' Compares Single values exactly. Only rows that are not Sell All or No Action are
		' changed, so Rebalance becomes a concrete buy or sell here, and an exact match
		' becomes No Action.
		Dim nCounter As Integer

		'Determine the order action for each position
		For nCounter = 0 To atOrders.Length - 1
			If atOrders(nCounter).nAction <> enuFolioActions.enuSellAll And atOrders(nCounter).nAction <> enuFolioActions.enuNoAction Then

				'Determine current action (BEWARE OF ROUND-OFF ERRORS!)
				If atOrders(nCounter).fOrigValue < atOrders(nCounter).fTargetValue Then
					atOrders(nCounter).nAction = enuFolioActions.enuBuy
				ElseIf atOrders(nCounter).fOrigValue > atOrders(nCounter).fTargetValue Then
					atOrders(nCounter).nAction = enuFolioActions.enuSell
				Else
					atOrders(nCounter).nAction = enuFolioActions.enuNoAction
				End If

			End If
		Next

	End Sub

	'Calculates the order total amount for the folio
	Private Function GetTotalOrderAmount(ByVal atOrders() As TypeFolioOrder) As Single

		Dim nIndex As Integer

		For nIndex = 0 To atOrders.Length - 1
			If atOrders(nIndex).nAction = enuFolioActions.enuBuy Then GetTotalOrderAmount = CType(Math.Round(GetTotalOrderAmount + atOrders(nIndex).fTargetValue, 2), Single)
		Next

	End Function

	'Finds the lowest target percent value
	Private Function GetLowestTargetPercent(ByVal atOrders() As TypeFolioOrder) As Single

		' Returns 0 for an empty array.
		Dim nIndex As Integer

		If atOrders.Length > 0 Then
			GetLowestTargetPercent = atOrders(0).fTargetPercent
		Else
			Return 0
		End If

		For nIndex = 1 To atOrders.Length - 1
			If atOrders(nIndex).fTargetPercent < GetLowestTargetPercent Then GetLowestTargetPercent = atOrders(nIndex).fTargetPercent
		Next nIndex

	End Function

	'Sets up portfolio positions database
	Private Sub SetupDatabase()

		'Open portfolio positions database
		If Not moDatabase Is Nothing Then moDatabase.Close()
		moDatabase = goDBEngine.OpenDatabase(modAppUtils.AppPath & POSITIONS_DB, False, False)

		'Setup QueryDefs in case they do not already exist
		SetupQueryDefs()

	End Sub

	'Creates saved positions queries
	Private Sub SetupQueryDefs()

		' The queries are dropped and created again on every Connect, so the SQL below always
		' replaces whatever an existing database file holds.
		Dim nQueryItem As Integer
		Dim sSQL As String

		'Remove query defs first so they can be updated
		nQueryItem = 0
		' The index moves on only when nothing was deleted, because Delete shifts the later
		' QueryDefs down one place. Advancing after a delete would skip the next one.
		Do While nQueryItem < moDatabase.QueryDefs.Count
			If StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_INSERT_POSITION, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_UPDATE_POSITION, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_UPDATE_POSITIONS, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_UPDATE_PURCHASEDATES, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_REMOVE_POSITION, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_REMOVE_ALL_POSITIONS, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_REMOVE_ALL_POSITIONS_FOLIO, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_REMOVE_ALL_POSITIONS_TYPE, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_BACKUP_TARGETS, CompareMethod.Text) = 0 _
			   Or StrComp(moDatabase.QueryDefs(nQueryItem).Name, QUERYDEF_CONVERT_POSITIONS, CompareMethod.Text) = 0 Then
				moDatabase.QueryDefs.Delete(moDatabase.QueryDefs(nQueryItem).Name)
			Else
				nQueryItem = nQueryItem + 1
			End If
		Loop

		'Insert position
		sSQL = "Parameters [parSymbol] Text, [parCountry] Text, [parExchange] Text, [parSymbolType] Int, [parAccountNumber] Text, " & _
		       "[parFolioNumber] Text, [parPosition] Int, [parTarget] Single, [parTargetSaved] Single, [parPurchaseDate] Date; Insert Into [FolioPositions] ([Symbol], " & _
		       "[Country], [Exchange], [SymbolType], [AccountNumber], [FolioNumber], [Position], [TargetPercentage], " & _
		       "[TargetPercentageSaved], [PurchaseDate]) Values([parSymbol], [parCountry], [parExchange], " & _
		       "[parSymbolType], [parAccountNumber], [parFolioNumber], [parPosition], [parTarget], [parTargetSaved], [parPurchaseDate]);"
		moDatabase.CreateQueryDef(QUERYDEF_INSERT_POSITION, sSQL)

		'Update position
		sSQL = "Parameters [parSymbol] Text, [parAccountNumber] Text, [parFolioNumber] Text, [parPosition] Int, [parTarget] Single; Update [FolioPositions] Set [Position] = [parPosition], " & _
		       "[TargetPercentage] = [parTarget] Where [Symbol] = [parSymbol] AND " & _
		       "[AccountNumber] = [parAccountNumber] AND [FolioNumber] = [parFolioNumber];"
		moDatabase.CreateQueryDef(QUERYDEF_UPDATE_POSITION, sSQL)

		'Update account's positions
		sSQL = "Parameters [parAccountNumber] Text, [parOldFolioNumber] Text, [parNewFolioNumber] Text; Update [FolioPositions] Set [FolioNumber] = [parNewFolioNumber] " & _
		       "Where [AccountNumber] = [parAccountNumber] AND [FolioNumber] = [parOldFolioNumber];"
		moDatabase.CreateQueryDef(QUERYDEF_UPDATE_POSITIONS, sSQL)

		'Update purchase dates
		sSQL = "Parameters [parAccountNumber] Text, [parFolioNumber] Text, [parSymbol] Text, [parPurchaseDate] Date; Update [FolioPositions] Set [PurchaseDate] = [parPurchaseDate] Where " & _
		       "[AccountNumber] = [parAccountNumber] AND [FolioNumber] = [parFolioNumber] AND [Symbol] = [parSymbol];"
		moDatabase.CreateQueryDef(QUERYDEF_UPDATE_PURCHASEDATES, sSQL)

		'Remove position
		sSQL = "Parameters [parSymbol] Text, [parAccountNumber] Text, [parFolioNumber] Text; Delete From [FolioPositions] Where " & _
		       "[AccountNumber] = [parAccountNumber] AND [FolioNumber] = [parFolioNumber] AND [Symbol] = [parSymbol];"
		moDatabase.CreateQueryDef(QUERYDEF_REMOVE_POSITION, sSQL)

		'Remove positions
		sSQL = "Parameters [parAccountNumber] Text, [parFolioNumber] Text; Delete From [FolioPositions] Where [AccountNumber] = [parAccountNumber] AND " & _
		       "[FolioNumber] = [parFolioNumber];"
		moDatabase.CreateQueryDef(QUERYDEF_REMOVE_ALL_POSITIONS, sSQL)

		'Remove positions of a folio
		sSQL = "Parameters [parFolioNumber] Text; Delete From [FolioPositions] Where [FolioNumber] = [parFolioNumber];"
		moDatabase.CreateQueryDef(QUERYDEF_REMOVE_ALL_POSITIONS_FOLIO, sSQL)

		'Remove positions of a type
		sSQL = "Parameters [parAccountNumber] Text, [parFolioNumber] Text, [parPosition] Int; Delete From [FolioPositions] Where [AccountNumber] = [parAccountNumber] AND " & _
		       "[FolioNumber] = [parFolioNumber] AND [Position] = [parPosition];"
		moDatabase.CreateQueryDef(QUERYDEF_REMOVE_ALL_POSITIONS_TYPE, sSQL)

		'Convert position
		sSQL = "Parameters [parOldPosition] Int, [parNewPosition] Int, [parAccountNumber] Text, [parFolioNumber] Text; Update [FolioPositions] Set [Position] = [parNewPosition] Where " & _
		       "[Position] = [parOldPosition] AND [AccountNumber] = [parAccountNumber] AND [FolioNumber] = [parFolioNumber];"
		moDatabase.CreateQueryDef(QUERYDEF_CONVERT_POSITIONS, sSQL)

		'Backup target percentages
		sSQL = "Update [FolioPositions] Set [TargetPercentageSaved] = [TargetPercentage]"
		' This query has no parameters and no Where clause. It copies TargetPercentage into
		' TargetPercentageSaved for every row in the table.
		moDatabase.CreateQueryDef(QUERYDEF_BACKUP_TARGETS, sSQL)

	End Sub

	'Determine if a brokerage symbol has any saved positions
	Private Function PositionExists(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByRef nAction As enuFolioActions) As Boolean

		' nAction is set only when a row is found, and it is otherwise left as passed in.
		Dim oSavedPosRS As Recordset
		Dim sSQL As String

		'Get the appropriate saved position (if it exists)
		sSQL = "Select [Symbol], [Position] From [FolioPositions] Where [AccountNumber] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND " & _
		       "      [FolioNumber] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND       [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"
		oSavedPosRS = moDatabase.OpenRecordset(sSQL, RecordsetTypeEnum.dbOpenForwardOnly)
		If Not oSavedPosRS.EOF Then
			PositionExists = True
			nAction = CType(oSavedPosRS.Fields("Position").Value, enuFolioActions)
		End If
		oSavedPosRS.Close()

	End Function

	'Get the saved target percentage for a position
	Private Function GetTarget(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByVal bBackup As Boolean) As Single

		' Returns 0 when there is no saved row. bBackup picks the copy made by BackupTargets
		' instead of the live target.
		Dim oSavedPosRS As Recordset
		Dim sField As String
		Dim sSQL As String

		If bBackup Then
			sField = "TargetPercentageSaved"
		Else
			sField = "TargetPercentage"
		End If

		'Get the appropriate saved position (std or backup)
		sSQL = "Select [" & sField & "] From [FolioPositions] Where [AccountNumber] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND " & _
		       "[FolioNumber] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND [Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"
		oSavedPosRS = moDatabase.OpenRecordset(sSQL, RecordsetTypeEnum.dbOpenForwardOnly)
		If Not oSavedPosRS.EOF Then
			GetTarget = CType(oSavedPosRS.Fields(sField).Value, Single)
		End If
		oSavedPosRS.Close()

	End Function

	'Fill in purchase date for items that exist in the db
	Private Sub FillInPurchaseDates(ByVal sAccountNumber As String, ByVal sFolioNumber As String)

		' If the positions table has no PurchaseDate column, the dates already on the grid are
		' kept.
		Dim oSavedPosRS As Recordset
		Dim oFolioView As DataView
		Dim sSymbol As String
		Dim dtPurchaseDate As DateTime
		Dim sSQL As String

		'First make sure the PurchaseDate field exists in the table.  If it doesn't exit.
		If Not FieldExists(POSITIONS_TABLE, "PurchaseDate", moDatabase) Then Exit Sub

		'Get all symbols in the folio
		sSQL = "Select [Symbol], [PurchaseDate] From [FolioPositions] Where [AccountNumber] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND " & _
		       "[FolioNumber] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"
		oSavedPosRS = moDatabase.OpenRecordset(sSQL, RecordsetTypeEnum.dbOpenForwardOnly)

		'Make a dv
		oFolioView = New DataView(mdtFolioHoldings)

		'Go through each symbol in the folio and fill in the purchase date
		Do While Not oSavedPosRS.EOF

			'Pull the purchase date
			sSymbol = CStr(oSavedPosRS.Fields("Symbol").Value)
			If Not IsDBNull(oSavedPosRS.Fields("PurchaseDate").Value) Then
				dtPurchaseDate = CDate(oSavedPosRS.Fields("PurchaseDate").Value)
			Else
				dtPurchaseDate = #1/1/1970#
			End If

			'Filter the temp dv for this symbol
			oFolioView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "' AND " & _
			                       "[Symbol] = '" & modDBUtils.SQLFixup(sSymbol) & "'"

			'Update the dv
			If oFolioView.Count > 0 Then
				oFolioView(0).Item("Purchase Date") = dtPurchaseDate
			End If

			'Moving on
			oSavedPosRS.MoveNext()

		Loop

		'Clean up memory
		oSavedPosRS.Close()

	End Sub

	'Check if a database field exists or not
	Private Function FieldExists(ByVal sTable As String, ByVal sField As String, ByVal oDatabase As DAO.Database) As Boolean

		' Returns False when the field is missing. A missing table makes the TableDefs lookup
		' raise an error.
		Dim oTableDef As TableDef
		Dim oField As Field

		'Set up target table
		oTableDef = oDatabase.TableDefs(sTable)

		'Go through each field to see if it exists or not
		For Each oField In oTableDef.Fields
			If StrComp(oField.Name, sField, CompareMethod.Text) = 0 Then Return True
		Next oField

	End Function

	'Add a holding to the dataview
	Public Sub AddFolioHolding(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByVal sSymbolName As String, ByVal nAction As enuFolioActions, ByVal fTarget As Single, ByVal dPurchaseDate As DateTime)

		'Initialize values
		AddFolioHolding(sAccountNumber, sFolioNumber, sSymbol, sSymbolName, fTarget, 0, 0, 0, 0, 0, dPurchaseDate, nAction, True)

		'Save this new position
		SavePosition(sAccountNumber, sFolioNumber, sSymbol, nAction, fTarget, dPurchaseDate, True)

	End Sub

	'Add a holding to the dataview with full control
	Private Sub AddFolioHolding(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sSymbol As String, ByVal sName As String, ByVal fTarget As Single, ByVal fCurrent As Single, ByVal fShares As Single, ByVal fLastTrade As Single, ByVal fWeight As Single, ByVal fCostBasis As Single, ByVal dPurchaseDate As DateTime, ByVal nAction As enuFolioActions, ByVal bNew As Boolean)

		Dim oFolioRD As DataRow

		'Add holding information to grid and merge
		oFolioRD = mdtFolioHoldings.NewRow
		oFolioRD.Item("Symbol") = sSymbol
		oFolioRD.Item("Name") = sName
		oFolioRD.Item("Target %") = fTarget
		oFolioRD.Item("Current %") = fCurrent
		oFolioRD.Item("Shares") = fShares
		oFolioRD.Item("Last Trade") = fLastTrade
		oFolioRD.Item("Total Value") = fShares * fLastTrade
		' The service weight is a percent and is stored as a fraction: 25 becomes 0.25.
		oFolioRD.Item("Weight") = fWeight / 100
		oFolioRD.Item("Gain\Loss") = fShares * fLastTrade - fCostBasis

		'No cost at all.  Just report no gain for the symbol.  Otherwise, report a gain percent by the equation
		'below.
		If fCostBasis <> 0 Then
			' Gain is a fraction of cost. 10 shares at 12 with a cost of 100 give a gain of 20
			' and 0.2.
			oFolioRD.Item("Percent Gain\Loss") = (fShares * fLastTrade - fCostBasis) / fCostBasis
		Else
			oFolioRD.Item("Percent Gain\Loss") = 0
		End If

		oFolioRD.Item("Purchase Date") = dPurchaseDate
		oFolioRD.Item("Account Number") = sAccountNumber
		oFolioRD.Item("Folio Number") = sFolioNumber
		oFolioRD.Item("Action") = nAction
		oFolioRD.Item("New") = bNew
		mdtFolioHoldings.Rows.Add(oFolioRD)

	End Sub

	'Add a pending or live order
	Private Sub AddFolioOrder(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal sOrderNumber As String, ByVal sSymbol As String, ByVal sStatus As String, ByVal sAction As String, ByVal sName As String, ByVal fTotalPrice As Single)

		Dim oFolioRD As DataRow

		'Add order information to grid
		oFolioRD = mdtFolioOrders.NewRow
		oFolioRD.Item("Order Number") = sOrderNumber
		oFolioRD.Item("Status") = sStatus
		oFolioRD.Item("Action") = sAction
		oFolioRD.Item("Symbol") = sSymbol
		oFolioRD.Item("Name") = sName
		' Target % comes from the saved position, and it is 0 when there is none.
		oFolioRD.Item("Target %") = GetTarget(sAccountNumber, sFolioNumber, sSymbol, False)
		oFolioRD.Item("Total Price") = fTotalPrice
		oFolioRD.Item("Account Number") = sAccountNumber
		oFolioRD.Item("Folio Number") = sFolioNumber
		mdtFolioOrders.Rows.Add(oFolioRD)

	End Sub

	'Remove all items in a dataview
	Private Sub ClearDataView(ByVal sAccountNumber As String, ByVal sFolioNumber As String, ByVal dvDataView As DataView)

		'Make sure dv contains only rows to be deleted in the DT
		dvDataView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "' AND [Folio Number] = '" & modDBUtils.SQLFixup(sFolioNumber) & "'"

		' Delete(0) is repeated because each deleted row leaves the view and the count drops.
		' An index loop would skip rows. This also overwrites any RowFilter the caller set.
		Do While dvDataView.Count > 0
			dvDataView.Delete(0)
		Loop

	End Sub

	'Set up portfolio order table
	Private Sub SetupFolioData()

		' Holdings are keyed on Symbol, Account Number and Folio Number, so a symbol appears
		' at most once per folio. GetSelectedRows depends on that when it keys rows by symbol.
		Dim aoPrimaryKey(0) As DataColumn
		Dim aoFolioPrimaryKey(1) As DataColumn
		Dim aoHoldingsPrimaryKey(2) As DataColumn
		Dim aoOrdersPrimaryKey(2) As DataColumn

		'Initialize objects
		mdtAccountInfo = New DataTable("AccountInfo")
		mdtFolioInfo = New DataTable("FolioInfo")
		mdtFolioHoldings = New DataTable("FolioHoldings")
		mdtFolioOrders = New DataTable("FolioOrders")

		'Setup account info grid
		mdtAccountInfo.Columns.Add("Account Name", Type.GetType("System.String"))
		mdtAccountInfo.Columns.Add("Total Cash", Type.GetType("System.Single"))
		mdtAccountInfo.Columns.Add("Total Value", Type.GetType("System.Single"))
		mdtAccountInfo.Columns.Add("Account Number", Type.GetType("System.String"))
		aoPrimaryKey(0) = mdtAccountInfo.Columns("Account Number")
		mdtAccountInfo.PrimaryKey = aoPrimaryKey

		'Setup folio info grid
		mdtFolioInfo.Columns.Add("Folio Name", Type.GetType("System.String"))
		mdtFolioInfo.Columns.Add("Folio Value", Type.GetType("System.Single"))
		mdtFolioInfo.Columns.Add("Asset %", Type.GetType("System.Single"))
		mdtFolioInfo.Columns.Add("Order Status", Type.GetType("System.Int32"))
		mdtFolioInfo.Columns.Add("New Folio", Type.GetType("System.Boolean"))
		mdtFolioInfo.Columns.Add("Account Number", Type.GetType("System.String"))
		mdtFolioInfo.Columns.Add("Folio Number", Type.GetType("System.String"))
		aoFolioPrimaryKey(0) = mdtFolioInfo.Columns("Account Number")
		aoFolioPrimaryKey(1) = mdtFolioInfo.Columns("Folio Number")
		mdtFolioInfo.PrimaryKey = aoFolioPrimaryKey

		'Setup holdings grid
		mdtFolioHoldings.Columns.Add("Symbol", Type.GetType("System.String"))
		mdtFolioHoldings.Columns.Add("Name", Type.GetType("System.String"))
		mdtFolioHoldings.Columns.Add("Target %", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Current %", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Weight", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Shares", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Total Value", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Last Trade", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Gain\Loss", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Percent Gain\Loss", Type.GetType("System.Single"))
		mdtFolioHoldings.Columns.Add("Purchase Date", Type.GetType("System.DateTime"))
		mdtFolioHoldings.Columns.Add("Account Number", Type.GetType("System.String"))
		mdtFolioHoldings.Columns.Add("Folio Number", Type.GetType("System.String"))
		mdtFolioHoldings.Columns.Add("Action", Type.GetType("System.Int32"))
		mdtFolioHoldings.Columns.Add("New", Type.GetType("System.Boolean"))
		aoHoldingsPrimaryKey(0) = mdtFolioHoldings.Columns("Symbol")
		aoHoldingsPrimaryKey(1) = mdtFolioHoldings.Columns("Account Number")
		aoHoldingsPrimaryKey(2) = mdtFolioHoldings.Columns("Folio Number")
		mdtFolioHoldings.PrimaryKey = aoHoldingsPrimaryKey

		'Setup orders grid
		mdtFolioOrders.Columns.Add("Order Number", Type.GetType("System.String"))
		mdtFolioOrders.Columns.Add("Status", Type.GetType("System.String"))
		mdtFolioOrders.Columns.Add("Action", Type.GetType("System.String"))
		mdtFolioOrders.Columns.Add("Symbol", Type.GetType("System.String"))
		mdtFolioOrders.Columns.Add("Name", Type.GetType("System.String"))
		mdtFolioOrders.Columns.Add("Target %", Type.GetType("System.Single"))
		mdtFolioOrders.Columns.Add("Total Price", Type.GetType("System.Single"))
		mdtFolioOrders.Columns.Add("Account Number", Type.GetType("System.String"))
		mdtFolioOrders.Columns.Add("Folio Number", Type.GetType("System.String"))
		aoOrdersPrimaryKey(0) = mdtFolioHoldings.Columns("Symbol")
		aoOrdersPrimaryKey(1) = mdtFolioHoldings.Columns("Account Number")
		aoOrdersPrimaryKey(2) = mdtFolioHoldings.Columns("Folio Number")
		mdtFolioHoldings.PrimaryKey = aoOrdersPrimaryKey

	End Sub

	'Fill in account values
	Private Sub UpdateAccountMarketValue(ByVal sAccountNumber As String)

		' Total Value is cash plus the Total Value of every holding in the account across all
		' its folios: 5000 plus 15000 gives 20000. With no holdings, it equals the cash.
		Dim oAcctView As New DataView(mdtAccountInfo)
		Dim oHoldingsView As New DataView(mdtFolioHoldings)
		Dim oHoldingDV As DataRowView
		Dim fHoldingsTotal As Single

		'Make sure the underlying table has the current account
		oAcctView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

		'Add in values for each holding in the account
		If oAcctView.Count > 0 Then

			'Pull in values for account
			oHoldingsView.RowFilter = "[Account Number] = '" & modDBUtils.SQLFixup(sAccountNumber) & "'"

			'Go through each symbol in the holdings grid for this account
			If oHoldingsView.Count > 0 Then

				'Iterate holdings for account
				For Each oHoldingDV In oHoldingsView
					fHoldingsTotal += CType(oHoldingDV.Item("Total Value"), Single)
				Next

				'Get account section total
				oAcctView(0).Item("Total Value") = Math.Round(CType(oAcctView(0).Item("Total Cash"), Single) + fHoldingsTotal, 2)

			Else

				oAcctView(0).Item("Total Value") = oAcctView(0).Item("Total Cash")

			End If

		End If

	End Sub

	'Set last error
	Private Sub WebServiceError(ByVal sError As String)

		'Note intial error in event
		msLastError = sError

	End Sub

End Class
