Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Xunit
Imports ObroVia
Imports OTBrokerageEngine2009
Imports OTBrokerageUtility2009

''' <summary>
''' The broker manager, the trade copier's client and server over .NET Remoting on this machine, and
''' COTUtility's relays. The program is unregistered: the server and client are started by the test's
''' own calls, behind the licence checks that the program makes.
''' </summary>
Public Class BrokerageTests
    Implements IDisposable

    ''' <summary>
    ''' The client's log next to the program; the first test reads its text to follow the order.
    ''' </summary>
    Private ReadOnly msLog As String = BradaTia.modAppUtils.AppPath & "\TradeProcessorClient.txt"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own manager, which the
    ''' constructor makes global and Dispose shuts down.
    ''' </summary>
    Private ReadOnly moManager As New CBrokerManager

    ''' <summary>
    ''' Records the calls made on the interface it stands for, answering each with its type's default.
    ''' </summary>
    Private Class CRecorder
        Inherits RealProxy
        ''' <summary>
        ''' Each call is recorded as its method name followed by its input arguments joined by
        ''' commas, for example RefreshChart(IBM,US,NYSE,Stocks).
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)

        Public Sub New(ByVal oType As Type)
            MyBase.New(oType)
        End Sub

        Public Overrides Function Invoke(ByVal oMessage As IMessage) As IMessage
            Dim oCall As IMethodCallMessage = CType(oMessage, IMethodCallMessage)
            Dim oReturnType As Type = CType(oCall.MethodBase, MethodInfo).ReturnType
            Calls.Add(oCall.MethodName & "(" & String.Join(",", oCall.InArgs) & ")")
            ' A value type can't be returned as Nothing, so it gets a default instance; Void and
            ' reference types get Nothing.
            Return New ReturnMessage(If(oReturnType.IsValueType AndAlso oReturnType IsNot GetType(Void), Activator.CreateInstance(oReturnType), Nothing), Nothing, 0, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        ' The brokerage database and the client log are deleted, so no saved users, settings or
        ' log lines carry over from an earlier test.
        File.Delete(BradaTia.modAppUtils.AppPath & "\Brokerage\Brokerage.otd")
        File.Delete(msLog)
        ' The manager is installed as the global broker manager for the length of the test, and
        ' Dispose clears it again.
        BradaTia.modUtilityMain.goBrokerManager = moManager
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The manager is shut down before the global reference to it is cleared.
        moManager.Shutdown()
        BradaTia.modUtilityMain.goBrokerManager = Nothing
    End Sub

    <Fact>
    Public Sub ClientOrderReachesServerWhichRefusesItsKey()
        moManager.Initialize(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        ' A free port keeps the server from clashing with another listener.
        Dim nPort As Integer = WebServicesTests.FreePort()
        moManager.StartTradeProcessorServer(nPort)
        ' The unregistered client sends as customer 0: the server knows it, so its key is what is checked.
        moManager.TradeProcessor.mcolUsers(0) = New CTradeProcessorUser With {.mnCustNum = 0, .mdClientAccountSize = 100000, .mfPercAllocation = 25, .mbAuthorizedStocks = True}
        Dim oClient As New CTradeProcessorWorker(False)
        Try
            ' The client gets an address, a port and a timeout, the same three values that the
            ' client window saves.
            oClient.SetURI("127.0.0.1", nPort, 30)
            oClient.Add(New COrder With {.Symbol = "IBM", .Exchange = "NYSE", .OrderAction = IOrder.enuOrderAction.Buy, .Quantity = 100, .ExecutionPrice = 120}, "IBM_")
            ' Delivery is not immediate, so the test polls every 50 ms and pumps messages until
            ' the log shows the refusal or 30 seconds have passed.
            Dim dUntil As Date = Now.AddSeconds(30)
            Do Until Now > dUntil OrElse (File.Exists(msLog) AndAlso File.ReadAllText(msLog).Contains("Invalid Key"))
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
        Finally
            ' The client's thread is stopped even when the send or the wait failed.
            oClient.ThreadStop()
        End Try
        ' Because the wait may have ended on the timeout, each step is checked: the order was
        ' received, was sent successfully, and was refused by the server for its key.
        Dim sLog As String = File.ReadAllText(msLog)
        Assert.Contains("Received Order", sLog)
        Assert.Contains("Sent to TradeProcessor. Status: True", sLog)
        Assert.Contains("Order rejected.  Invalid Key.", sLog)
    End Sub

    <Fact>
    Public Sub OrderTypesSurviveTheRoundTripToTheServer()
        ' Each of these order types is converted to the server's order interface and back, and
        ' must come out as the type it went in as.
        For Each nType As IOrder.enuOrderType In New IOrder.enuOrderType() {IOrder.enuOrderType.MarketOnClose, IOrder.enuOrderType.MarketOnOpen, _
                IOrder.enuOrderType.Stop, IOrder.enuOrderType.AtMarket, IOrder.enuOrderType.LimitOnClose, IOrder.enuOrderType.StopLoss}
            Dim oSent As NSTradeProcessorInterface.ITradeProcessorOrder = CTradeProcessorWorker.ConvertOrder(New COrder With {.OrderType = nType})
            Assert.Equal(nType, CTradeProcessorWorker.ConvertOrder(oSent).OrderType)
        Next
    End Sub

    <Fact>
    Public Sub ClientWindowSavesAddressPortAndTimeoutAndRefusesAPortThatIsNoNumber()
        moManager.Initialize(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        Dim sURI As String = Nothing, nPort As Integer, nTimeout As Integer
        Using frm As New frmTradeProcessorClient
            frm.Show()
            frm.tdbSendTrades.DataSource = New DataTable
            frm.txtIPAddress.Text = "127.0.0.1"
            ' "79x0" is no number, so OK saves nothing: the port still reads 7821 and the address
            ' is empty.
            frm.txtPort.Text = "79x0"
            frm.txtSendTimeout.Text = "15"
            frm.cmdOK.PerformClick()
            moManager.OTUtility.GetTradeProcessorURL(sURI, nPort, nTimeout)
            Assert.Equal(7821, nPort)
            Assert.Equal("", sURI)

            frm.txtPort.Text = "7900"
            frm.cmdOK.PerformClick()
            ' With a valid port, OK succeeds and the form ends with DialogResult.OK.
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        moManager.OTUtility.GetTradeProcessorURL(sURI, nPort, nTimeout)
        Assert.Equal({"127.0.0.1", "7900", "15"}, {sURI, CStr(nPort), CStr(nTimeout)})
        ' A new CTradeProcessorClient reads the same three values, which shows they were stored
        ' and not only held by the manager's objects.
        Dim oSaved As New CTradeProcessorClient
        oSaved.GetTradeProcessorURL(sURI, nPort, nTimeout)
        oSaved.Dispose()
        Assert.Equal({"127.0.0.1", "7900", "15"}, {sURI, CStr(nPort), CStr(nTimeout)})
    End Sub

    <Fact>
    Public Sub UserAddedOnTheServerIsSavedWithItsRights()
        moManager.Initialize(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        moManager.StartTradeProcessorServer(WebServicesTests.FreePort())
        Using frm As New frmTradeProcessorAddUser
            ' The form's fields give the number, name, account size, allocation percentage and
            ' rights, with stocks off and futures on.
            frm.txtCustNum.Text = "4711"
            frm.txtName.Text = "Copier"
            frm.txtAccountValue.Text = "50000"
            frm.txtAllocation.Text = "50"
            frm.chkStocks.Checked = False
            frm.chkFutures.Checked = True
            frm.Show()
            frm.cmdOK.PerformClick()
        End Using
        ' LoadAllUsers reads the users again from the database, so the user from the form must
        ' have been saved there.
        moManager.TradeProcessor.LoadAllUsers()
        Dim oUser As CTradeProcessorUser = moManager.TradeProcessor.mcolUsers(4711)
        Assert.Equal({"Copier", "50000", "50", "False", "True"}, {oUser.msName, CStr(oUser.mdClientAccountSize), CStr(oUser.mfPercAllocation), CStr(oUser.mbAuthorizedStocks), CStr(oUser.mbAuthorizedFutures)})
        Using oIni As New BradaTia.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            ' The list is rewritten to two slots, the first naming 999, for which no user was ever
            ' saved, and the second naming 4711.
            oIni.SaveData("TradeProcessor", "NumUsers", 2)
            oIni.SaveData("TradeProcessor", "User_0", 999)
            oIni.SaveData("TradeProcessor", "User_1", 4711)
        End Using
        moManager.TradeProcessor.LoadAllUsers()
        ' After reloading, 4711 is still found, and the server window lists it first, so the
        ' unknown 999 is skipped.
        Assert.True(moManager.TradeProcessor.mcolUsers.ContainsKey(4711))
        Using frm As New frmTradeProcessorServer
            frm.Show()
            Assert.Equal("4711", frm.lvwUsers.Items(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub UtilityRelaysBrokerEventsAndForwardsChartCalls()
        ' GetTransparentProxy gives an object of the recorder's interface, and each call on it
        ' reaches Invoke.
        Dim oWatch As New CRecorder(GetType(IOTSignalWatch))
        Dim oOrders As New CRecorder(GetType(IOrderEventsNotify))
        Dim oPositions As New CRecorder(GetType(IPositionEventsNotify))
        ' The signal watch and the order and position notifiers are recorders; the last argument
        ' 42 becomes the utility's customer number.
        moManager.Initialize(CType(oWatch.GetTransparentProxy(), IOTSignalWatch), Nothing, Nothing, Nothing, CType(oOrders.GetTransparentProxy(), IOrderEventsNotify), _
                             CType(oPositions.GetTransparentProxy(), IPositionEventsNotify), Nothing, Nothing, 42)
        ' This recorded position serves only as an argument to PositionAdded.
        Dim oPosition As IPosition = CType(New CRecorder(GetType(IPosition)).GetTransparentProxy(), IPosition)

        ' OTUtility is cast to the notify interfaces it implements; each event must be passed on
        ' to the matching recorder, and RefreshChart to the signal-watch recorder.
        CType(moManager.OTUtility, IOrderEventsNotify).OrderExecuted(New COrder With {.Symbol = "IBM"})
        CType(moManager.OTUtility, IPositionEventsNotify).PositionAdded(oPosition)
        moManager.OTUtility.RefreshChart("IBM", "US", "NYSE", enuSymbolType.Stocks)

        ' The recorded argument text is the order type's full name, replaced by IBM to get a fixed
        ' string; Single also proves there was exactly one order call.
        Assert.Equal("OrderExecuted(IBM)", oOrders.Calls.Single().Replace(GetType(COrder).FullName, "IBM"))
        ' Only the method name is compared for the position event, cut off at the first
        ' parenthesis.
        Assert.Equal({"PositionAdded"}, oPositions.Calls.Select(Function(s) s.Substring(0, s.IndexOf("("c))))
        Assert.Equal({"RefreshChart(IBM,US,NYSE," & enuSymbolType.Stocks.ToString() & ")"}, oWatch.Calls)
        Assert.Equal(42, moManager.OTUtility.CustNum)
    End Sub

    <Fact>
    Public Sub UnregisteredProgramRefusesTheTradeCopierAndPro()
        moManager.Initialize(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        ' Without a licence, Initialize sets up no trade processor.
        Assert.Null(moManager.TradeProcessor)
        Dim nForms As Integer = Application.OpenForms.Count
        moManager.EditTradeProcessorSettingsClient()
        moManager.StartTradeProcessorServer(WebServicesTests.FreePort())
        moManager.EditTradeProcessorSettingsServer()
        ' The open-form count is unchanged, so neither settings call opened a window, and the
        ' server reports itself off even after the start call.
        Assert.Equal(nForms, Application.OpenForms.Count)
        Assert.False(moManager.OTUtility.TradeProcessorServerEnabled)
        Assert.False(moManager.OTUtility.ProUser)
    End Sub

    <Fact>
    Public Sub ReInitSecurityReloadsTheLicenceTheTradePlanEngineIsGiven()
        ' The error flag is shared by the process, so it is cleared first; the last assertion then
        ' shows that neither ReInitSecurity call raised an error.
        ObroVia.modOTError.ResetError()
        moManager.Initialize(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, 0)
        ' Initialize gives the trade plan engine the brokerage engine's security object: both
        ' globals refer to the same instance.
        Assert.Same(OTBrokerageEngine2009.modMain.goSecurity, OTTradePlanEngine2009.modTradePlanEngine.goSecurity)
        moManager.ReInitSecurity()
        ' After reloading, the unregistered licence still doesn't authorize PRO.
        Assert.False(OTTradePlanEngine2009.modTradePlanEngine.goSecurity.AuthorizedPRO())
        ' With the engine's reference cleared, ReInitSecurity must cope with Nothing without
        ' flagging an error.
        OTTradePlanEngine2009.modTradePlanEngine.goSecurity = Nothing
        moManager.ReInitSecurity()
        Assert.False(ObroVia.modOTError.ErrorOccurred())
    End Sub

End Class
