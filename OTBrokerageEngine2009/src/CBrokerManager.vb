Option Strict Off
Option Explicit On

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports ObroVia
Imports ObroVia.modLocalize
Imports BradaTia
Imports OTBrokerageUtility2009

''' <summary>
''' The program's broker manager (goBrokerManager). Initialize creates COTUtility, which relays the
''' brokers' events to the program's sinks and runs the trade copier's client; the trade copier's
''' server (TradeProcessor, published over .NET Remoting) runs where the licence authorizes it.
''' The brokers' own clients are outside programs that no part holds, so no broker is held: what
''' needs one answers as with no broker.
''' </summary>
Public Class CBrokerManager
    Implements IBrokerManager

    ''' <summary>
    ''' Object URI under which CTradeProcessorNotifyOrder is registered; a client reaches it at this
    ''' name on the server's port, so client and server must use the same string.
    ''' </summary>
    Friend Const TRADE_PROCESSOR_URI As String = "TradeProcessor.NotifyOrder"

    ''' <summary>
    ''' Nothing until StartTradeProcessorServer runs and again after Shutdown; being set is the test
    ''' for a running server here and in the server's settings window, which reads it through
    ''' goBrokerManager.
    ''' </summary>
    Friend TradeProcessor As CTradeProcessorServer
    ''' <summary>
    ''' Created in Initialize and disposed in Shutdown; the summary's precondition about the
    ''' program's thread comes from where this form is built.
    ''' </summary>
    Friend moThreadSynch As frmThreadSynch
    ''' <summary>
    ''' Created in Initialize and handed to the trade copier's server; OTUtility returns it, so it
    ''' is Nothing before Initialize and after Shutdown.
    ''' </summary>
    Private moOTUtility As COTUtility
    ''' <summary>
    ''' Passed to COTUtility and CTradeProcessorServer as it stands, and returned unchanged by
    ''' DataManager.
    ''' </summary>
    Private moDataManager As IDataManager
    ''' <summary>
    ''' Opened lazily by BrokerageDB and closed and cleared by Shutdown, so the next read of
    ''' BrokerageDB opens it again.
    ''' </summary>
    Private moBrokerDB As DAO.Database
    ''' <summary>
    ''' Kept so Shutdown can unregister the channel and stop listening on the port.
    ''' </summary>
    Private moChannel As TcpChannel
    ''' <summary>
    ''' Shared, so it outlives any one instance: after a Shutdown, or from another CBrokerManager, a
    ''' new start registers a channel but leaves the service type registered only once per process.
    ''' </summary>
    Private Shared mbPublished As Boolean

    ''' <summary>
    ''' Call on the program's thread: the trade copier's server runs its orders there.
    ''' </summary>
    Public Sub Initialize(ByVal oSignalWatch As IOTSignalWatch, ByVal oDPManager As IOTDPMgr, ByVal oOTAlertNotify As IAlertNotify, _
                          ByVal oOTFulcrumNotify As IFulcrumNotify, ByVal oOTOrderNotify As IOrderEventsNotify, _
                          ByVal oOTPositionNotify As IPositionEventsNotify, ByVal oOTOrderNotificationNotify As IOrderNotificationEventsNotify, _
                          ByVal oOTBrokerNotify As IBrokerEventsNotify, ByVal nCustNum As Integer) Implements IBrokerManager.Initialize
        ' Set before anything else so the trade plan engine checks licences against this
        ' assembly's object from the start.
        OTTradePlanEngine2009.modTradePlanEngine.goSecurity = goSecurity
        ' The form is built on the calling thread, so work later invoked through it runs on that
        ' same thread.
        moThreadSynch = New frmThreadSynch
        ' Built before the server starts, because StartTradeProcessorServer hands this object to
        ' CTradeProcessorServer.
        moOTUtility = New COTUtility(oSignalWatch, oOTAlertNotify, oOTFulcrumNotify, oOTOrderNotify, oOTPositionNotify, _
                                     oOTOrderNotificationNotify, oOTBrokerNotify, moDataManager, nCustNum)
        ' Without the server licence TradeProcessor stays Nothing, and
        ' EditTradeProcessorSettingsServer shows a refusal instead.
        If goSecurity.AuthorizedTradeProcessorServer() Then
            Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            ' The port is read from key Port in section TradeProcessor of the brokerage database's
            ' settings table, with 7821 passed as the default.
            Dim nPort As Integer = oIni.LoadData("TradeProcessor", "Port", 7821)
            ' The settings object is disposed before the server starts, so it is not kept open
            ' while the channel runs.
            oIni.Dispose()
            StartTradeProcessorServer(nPort)
        End If
    End Sub

    ''' <summary>
    ''' Publishes the trade copier's server at tcp://(this machine):nPort/TradeProcessor.NotifyOrder.
    ''' </summary>
    Friend Sub StartTradeProcessorServer(ByVal nPort As Integer)
        ' A second call while the server is running returns at once, so no second channel is
        ' opened on the port.
        If TradeProcessor IsNot Nothing Then Return
        ' Reading BrokerageDB here opens the brokerage database if it isn't open yet, so the
        ' server and the manager share one DAO database.
        TradeProcessor = New CTradeProcessorServer(moOTUtility, moDataManager, BrokerageDB)
        moChannel = New TcpChannel(nPort)
        ' The False is Remoting's ensureSecurity argument, so no encryption or signing is asked of
        ' the channel.
        ChannelServices.RegisterChannel(moChannel, False)
        ' The object's address is published once in the program's life; each call creates its object.
        If Not mbPublished Then RemotingConfiguration.RegisterWellKnownServiceType(GetType(CTradeProcessorNotifyOrder), TRADE_PROCESSOR_URI, WellKnownObjectMode.SingleCall)
        ' Set after the test, so only the first start in the process registers the service type.
        mbPublished = True
    End Sub

    ''' <summary>
    ''' The channel is unregistered before the server is disposed, so no new remote call arrives
    ''' mid-teardown. Each field is checked and then cleared, so a second Shutdown, for example
    ''' through Dispose, does nothing. A later StartTradeProcessorServer can start again because
    ''' TradeProcessor is Nothing.
    ''' </summary>
    Public Sub Shutdown() Implements IBrokerManager.Shutdown
        If TradeProcessor IsNot Nothing Then
            ChannelServices.UnregisterChannel(moChannel)
            TradeProcessor.Dispose()
            TradeProcessor = Nothing
        End If
        ' Disposed through IDisposable, then cleared, so OTUtility returns Nothing from here on.
        If moOTUtility IsNot Nothing Then CType(moOTUtility, IDisposable).Dispose()
        moOTUtility = Nothing
        If moThreadSynch IsNot Nothing Then moThreadSynch.Dispose()
        moThreadSynch = Nothing
        ' Closing the DAO database lets BrokerageDB reopen it cleanly on the next read.
        If moBrokerDB IsNot Nothing Then moBrokerDB.Close()
        moBrokerDB = Nothing
    End Sub

    ''' <summary>
    ''' Dispose only runs Shutdown, so it is safe to call after, or instead of, Shutdown.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Shutdown()
    End Sub

    Public Sub EditTradeProcessorSettingsClient() Implements IBrokerManager.EditTradeProcessorSettingsClient
        ' Licence is checked before the form is built, so an unlicensed user only sees the
        ' refusal.
        If Not goSecurity.AuthorizedTradeProcessorClient() Then
            ShowRefusal(TL("Your registration does not include the Trade Processor client."))
            Return
        End If
        Dim frm As New frmTradeProcessorClient
        ' False selects the trade copier client's settings; EditEliteTraderSettings shows the same
        ' form with True.
        frm.DisplayForm(False)
    End Sub

    ''' <summary>
    ''' When licensed but the server isn't running (TradeProcessor is Nothing), nothing happens and
    ''' no message appears.
    ''' </summary>
    Public Sub EditTradeProcessorSettingsServer() Implements IBrokerManager.EditTradeProcessorSettingsServer
        If Not goSecurity.AuthorizedTradeProcessorServer() Then
            ShowRefusal(TL("Your registration does not include the Trade Processor server."))
        ElseIf TradeProcessor IsNot Nothing Then
            TradeProcessor.EditSettings()
        End If
    End Sub

    ''' <summary>
    ''' No licence check here, unlike the client settings, though it opens the same form.
    ''' </summary>
    Public Sub EditEliteTraderSettings() Implements IBrokerManager.EditEliteTraderSettings
        Dim frm As New frmTradeProcessorClient
        frm.DisplayForm(True)
    End Sub

    Private Shared Sub ShowRefusal(ByVal sMessage As String)
        ' During automated tests the message box is skipped so a modal dialog can't block the run;
        ' the callers still return without acting.
        If Not ObroVia.modMain.gbAutoTesting Then MsgBox(sMessage, MsgBoxStyle.Exclamation, TL("Trade Processor"))
    End Sub

    ''' <summary>
    ''' Loads the registration again; the trade plan engine holds the same licence object.
    ''' </summary>
    Public Sub ReInitSecurity() Implements IBrokerManager.ReInitSecurity
        ' Reloads the registration through the trade plan engine, with nothing reloaded in this
        ' class itself.
        OTTradePlanEngine2009.modTradePlanEngine.ReInitSecurity()
    End Sub

    Public ReadOnly Property OTUtility As IOTUtility Implements IBrokerManager.OTUtility
        Get
            ' Returned as IOTUtility, so callers see only that interface of the COTUtility.
            Return moOTUtility
        End Get
    End Property

    ''' <summary>
    ''' The brokerage database (Brokerage\Brokerage.otd), created when it isn't there.
    ''' </summary>
    Public ReadOnly Property BrokerageDB As Object Implements IBrokerManager.BrokerageDB
        Get
            ' A CIni is constructed on the database path and disposed at once before DAO opens the
            ' file; nothing is read from it here.
            If moBrokerDB Is Nothing Then
                Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                oIni.Dispose()
                ' The first caller's open is cached, so every later caller gets the same Database
                ' object until Shutdown.
                moBrokerDB = New DAO.DBEngine().OpenDatabase(CDBUtils.BrokerageDBPath)
            End If
            Return moBrokerDB
        End Get
    End Property

    Public ReadOnly Property DataManager As IDataManager Implements IBrokerManager.DataManager
        Get
            ' Returned exactly as held.
            Return moDataManager
        End Get
    End Property

#Region "No broker is held"

    Public Function BrokerList(ByRef asBrokers() As String) As Integer Implements IBrokerManager.BrokerList
        ' An empty array rather than Nothing, so a caller looping to asBrokers.Length sees zero
        ' brokers.
        asBrokers = New String() {}
        Return 0
    End Function

    Public Function SetDefaultBroker(ByVal sBroker As String, ByRef sError As String) As Boolean Implements IBrokerManager.SetDefaultBroker
        ' TL fills %1 with the broker's name, and every request fails because no broker is held.
        sError = TL("Broker %1 is not available.", sBroker)
        Return False
    End Function

    Public Function GetSimulationAccounts(ByRef asAccountNames() As String) As Integer Implements IBrokerManager.GetSimulationAccounts
        ' Same empty-array answer as BrokerList, with a count of 0.
        asAccountNames = New String() {}
        Return 0
    End Function

    Public Function GetSimulationOrdersFromPortfolio(ByVal sAccountName As String, ByRef aoOrders() As CEquityOrder) As Integer Implements IBrokerManager.GetSimulationOrdersFromPortfolio
        ' Returns no orders for any account name.
        aoOrders = New CEquityOrder() {}
        Return 0
    End Function

    Public Function GenerateReport(ByVal oDPMgr As IOTDPMgr, ByVal nReportType As enuReportTypes, ByVal sAccountName As String, ByVal dBeginDate As Date, _
                                   ByVal dEndDate As Date, ByVal bShortTerm As Boolean, ByVal bPrint As Boolean) As Boolean Implements IBrokerManager.GenerateReport
        ' No report is produced for any type or date range.
        Return False
    End Function

    Public Function EditSettings() As Boolean Implements IBrokerManager.EditSettings
        Return False
    End Function

    ''' <summary>
    ''' These display and synch members do nothing, since there is no broker to show or update.
    ''' </summary>
    Public Sub ShowAccountInfo() Implements IBrokerManager.ShowAccountInfo
    End Sub

    Public Sub ShowPositionInfo() Implements IBrokerManager.ShowPositionInfo
    End Sub

    Public Sub ShowOrderInfo() Implements IBrokerManager.ShowOrderInfo
    End Sub

    Public Sub SynchOpenPositions() Implements IBrokerManager.SynchOpenPositions
    End Sub

    Public Sub ImportPortfolio(ByVal sPortfolioDBPath As String, ByVal sOTDBPath As String) Implements IBrokerManager.ImportPortfolio
    End Sub

    Public Sub UpdatePortfolio() Implements IBrokerManager.UpdatePortfolio
    End Sub

    Public Sub ShowNotifications() Implements IBrokerManager.ShowNotifications
    End Sub

    ''' <summary>
    ''' No broker plot is kept, so drawing into buffers and destroying a plot do nothing for any
    ''' chart.
    ''' </summary>
    Public Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String) Implements IBrokerManager.DrawIntoBuffers
    End Sub

    Public Sub DrawBuffers(ByVal sChartID As String) Implements IBrokerManager.DrawBuffers
    End Sub

    Public Sub DestroyPlot(ByVal sChartID As String) Implements IBrokerManager.DestroyPlot
    End Sub

    Public Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, _
                              ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean Implements IBrokerManager.MouseMove
        ' False for every mouse event, so the chart's own handling goes ahead.
        Return False
    End Function

    Public Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, _
                              ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean Implements IBrokerManager.MouseDown
        Return False
    End Function

    Public Function MouseUp(ByVal Button As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, _
                            ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean Implements IBrokerManager.MouseUp
        Return False
    End Function

    ''' <summary>
    ''' A width of 0 leaves the chart no room for broker chevrons.
    ''' </summary>
    Public Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer Implements IBrokerManager.ChevronAreaWidth
        Return 0
    End Function

    Public ReadOnly Property BrokerClients As IBrokerClientCollection Implements IBrokerManager.BrokerClients
        Get
            ' Callers must allow for Nothing; the same holds for every manager and control
            ' property below.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DefaultBroker As IBrokerClient Implements IBrokerManager.DefaultBroker
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GlobalTradePlanManager As ITradePlanManager Implements IBrokerManager.GlobalTradePlanManager
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GlobalFulcrumManager As IFulcrumManager Implements IBrokerManager.GlobalFulcrumManager
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property TradePlanManager As ITradePlanManager Implements IBrokerManager.TradePlanManager
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property AlertManager As IAlertManager Implements IBrokerManager.AlertManager
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property AnalyzeManager As IAnalyzeManager Implements IBrokerManager.AnalyzeManager
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GameControl As IGameControl Implements IBrokerManager.GameControl
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property LabControl As ILabControl Implements IBrokerManager.LabControl
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property PortfolioDateUpdated As Date Implements IBrokerManager.PortfolioDateUpdated
        Get
            ' Date.MinValue means the portfolio has never been updated.
            Return Date.MinValue
        End Get
    End Property

#End Region

End Class
