Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports Xunit
Imports ObroVia
Imports OTWeb2009
Imports QualeZa

''' <summary>
''' The program's web services against their stand-ins under stubs/, each started here on a free
''' loopback port: CWebComm (OTWebServer) and the FOLIOfn account (FolioServer). The services'
''' addresses are the [WebServices] entries of AppPath\Database\OTWeb.ini.
''' </summary>
Public Class WebServicesTests
    Implements IDisposable

    ''' <summary>
    ''' A new temporary directory name for each test instance, made unique by a GUID in its 32-digit
    ''' "N" form; xUnit builds a fresh class instance per test, so tests never share data files, and
    ''' Dispose deletes the directory recursively.
    ''' </summary>
    Private ReadOnly msData As String = Path.Combine(Path.GetTempPath(), "otweb" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Holds whichever local HTTP server the test started, since StartWebComm and StartFolioServer
    ''' both assign it, so Dispose can close it.
    ''' </summary>
    Private moServer As HttpListener
    Private moWebComm As CWebComm
    Private moFolioView As frmFolioView
    ''' <summary>
    ''' Kept as a field so a test can read the calls recorded on the broker proxy after login.
    ''' </summary>
    Private moFocusList As CFake

    ''' <summary>
    ''' Runs before each test: it sets the shared automatic-testing flag and makes sure the global
    ''' busy-cursor object exists before library code runs.
    ''' </summary>
    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        ' Created only when missing, so one instance carries over between tests in the same
        ' process.
        If ObroVia.modMain.goMouse Is Nothing Then ObroVia.modMain.goMouse = New BradaTia.CBusy
        Directory.CreateDirectory(msData)
    End Sub

    ''' <summary>
    ''' Closes the form and the CWebComm before the server they talk to, and the server before the
    ''' directory it serves its files from is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If moFolioView IsNot Nothing Then moFolioView.Close()
        If moWebComm IsNot Nothing Then moWebComm.Dispose()
        If moServer IsNot Nothing Then moServer.Close()
        Directory.Delete(msData, True)
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick an unused loopback port; the listener is stopped at
    ''' once so the test server can bind that port next.
    ''' </summary>
    Friend Shared Function FreePort() As Integer
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        FreePort = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
    End Function

    ''' <summary>
    ''' Points the program's setting sKey at http://127.0.0.1:nPort/.
    ''' </summary>
    Friend Shared Sub SetServiceAddress(ByVal sKey As String, ByVal nPort As Integer)
        ' The program's own settings file, shared by all tests, so each call rewrites the entry
        ' that earlier tests left.
        Dim sIni As String = Path.Combine(BradaTia.modAppUtils.AppPath(), "Database", "OTWeb.ini")
        ' Drops every line starting with "sKey=", so repeated calls leave a single entry for the
        ' key; a missing file starts from an empty list.
        Dim asLines As List(Of String) = If(File.Exists(sIni), File.ReadAllLines(sIni).Where(Function(s) Not s.StartsWith(sKey & "=")).ToList(), New List(Of String))
        ' A file without the section gets its header appended at the end.
        If Not asLines.Contains("[WebServices]") Then asLines.Add("[WebServices]")
        ' The new entry goes right after the section header, so it becomes the section's first
        ' entry whatever else the section holds.
        asLines.Insert(asLines.IndexOf("[WebServices]") + 1, sKey & "=http://127.0.0.1:" & nPort & "/")
        ' Creates the Database directory on a first run, where neither it nor the file exists yet.
        Directory.CreateDirectory(Path.GetDirectoryName(sIni))
        File.WriteAllLines(sIni, asLines)
    End Sub

    ''' <summary>
    ''' The web service's stand-in on the data files given (name, text, ...) in sDir, the program's
    ''' OTWeb.ini pointed at it.
    ''' </summary>
    Friend Shared Function StartWebServer(ByVal sDir As String, ByVal asFiles() As String) As HttpListener
        ' asFiles alternates file name and content, so its length must be even; an odd length
        ' makes asFiles(i + 1) go out of range on the last name.
        For i As Integer = 0 To asFiles.Length - 1 Step 2
            File.WriteAllText(Path.Combine(sDir, asFiles(i)), asFiles(i + 1))
        Next
        ' The data files are written before the server starts, and the address is written after
        ' the port is known.
        Dim nPort As Integer = FreePort()
        StartWebServer = OTWebServer.modServer.Start(nPort, sDir)
        SetServiceAddress("OTWebService", nPort)
    End Function

    ''' <summary>
    ''' The FOLIOfn stand-in on msData's folio.xml, the program's OTWeb.ini pointed at it, no positions saved.
    ''' </summary>
    Private Sub StartFolioServer()
        Dim nPort As Integer = FreePort()
        ' The server is started on folio.xml, which LogIn or DemoFromTheToolsMenu writes before
        ' calling here.
        moServer = FolioServer.modServer.Start(nPort, Path.Combine(msData, "folio.xml"))
        SetServiceAddress("FolioService", nPort)
        ' Saved positions are cleared on each start, so positions saved by an earlier test cannot
        ' show up in this one.
        ClearSavedPositions()
    End Sub

    ''' <summary>
    ''' The web service's stand-in on its data files, and the program's CWebComm pointed at it.
    ''' </summary>
    Private Function StartWebComm(ByVal ParamArray asFiles() As String) As CWebComm
        ' The server is stored in moServer so Dispose closes it; StartWebServer has already
        ' pointed the ini at its port.
        moServer = StartWebServer(msData, asFiles)
        ' The CWebComm is only created after the ini holds the new address.
        moWebComm = New CWebComm()
        Return moWebComm
    End Function

    Private Function Recorded(ByVal sOperation As String) As String()
        Return File.ReadAllLines(Path.Combine(msData, sOperation & ".txt"))
    End Function

    <Fact>
    Public Sub AgreementsAnswerFromTheUserFile()
        ' Each user line is tab-separated: login, password, id, name and two 1/0 flags; the
        ' asserts match the fifth field to the brokerage agreement and the sixth to the other
        ' agreement.
        Dim oWebComm As CWebComm = StartWebComm("users.txt", "ann" & vbTab & "pw1" & vbTab & "17" & vbTab & "Ann" & vbTab & "1" & vbTab & "0" & vbLf & _
                                                                 "bob" & vbTab & "pw2" & vbTab & "18" & vbTab & "Bob" & vbTab & "0" & vbTab & "1")
        Assert.True(oWebComm.HasBrokerageAgreement("ann", "pw1"))
        Assert.False(oWebComm.HasOmniPilotAgreement("ann", "pw1"))
        Assert.False(oWebComm.HasBrokerageAgreement("bob", "pw2"))
        Assert.True(oWebComm.HasOmniPilotAgreement("bob", "pw2"))
        ' A right login with a wrong password answers False rather than the stored flag.
        Assert.False(oWebComm.HasBrokerageAgreement("ann", "wrong"))
    End Sub

    <Fact>
    Public Sub SubscriptionAndRegistrationAreRefused()
        ' Both agreement flags are set, yet the subscription check and the registration list still
        ' come back refused and empty.
        Dim oWebComm As CWebComm = StartWebComm("users.txt", "ann" & vbTab & "pw1" & vbTab & "17" & vbTab & "Ann" & vbTab & "1" & vbTab & "1")
        ' Starts as Nothing; GetRegList must fill it ByRef with an empty array, because
        ' Assert.Empty fails on Nothing.
        Dim anItems() As Integer = Nothing
        Assert.False(oWebComm.DoSubscriptionCheck("ann", "pw1", "ANY-KEY"))
        Assert.Equal(0, oWebComm.GetRegList("ann", "pw1", anItems))
        Assert.Empty(anItems)
    End Sub

    <Fact>
    Public Sub LoginAndLogoutAreRecorded()
        ' No data files are needed, since these operations only write records.
        Dim oWebComm As CWebComm = StartWebComm()
        Dim dLogin As Date = oWebComm.LoginUser("Feed", "ann", "RT", "OT2009", "14.3", "1", "Linux", "PC1", "s1", "h1", "c1", "")
        ' The returned login date must be the server's current time, give or take a minute.
        Assert.True(Math.Abs((Date.Now - dLogin).TotalMinutes) < 1)
        oWebComm.LogoutUser("Feed", "ann", dLogin, 2, New Short() {1, 2}, New Short() {3, 3}, New Short() {1, 5})
        Assert.StartsWith("Feed" & vbTab & "ann" & vbTab & "RT" & vbTab & "OT2009", Recorded("LoginUser")(0))
        ' Each Short array is recorded as its values joined by commas, so {1, 2} is stored as
        ' "1,2".
        Assert.EndsWith(vbTab & "2" & vbTab & "1,2" & vbTab & "3,3" & vbTab & "1,5", Recorded("LogoutUser")(0))
    End Sub

    <Fact>
    Public Sub FeedTradeTypeAndTradeLogAreStored()
        Dim oWebComm As CWebComm = StartWebComm()
        Assert.True(oWebComm.SetDataFeed(17, "FeedA", "FeedB"))
        Assert.True(oWebComm.SetTradeType(17, True))
        Assert.True(oWebComm.SavePosition(17, "Broker", "Acct", "IBM", "US", "NYSE", enuSymbolType.enuStock, #1/5/2026#, #1/9/2026#, 100.5, 110.25, 975))
        Assert.True(oWebComm.SavePositionTransaction(17, "Broker", "Acct", "IBM", "US", "NYSE", enuSymbolType.enuStock, #1/5/2026#, #1/9/2026#, IOrder.enuOrderAction.Sell, IOrder.enuOrderType.Limit, 100, 110.25, 1, 11024))
        Assert.Equal("17" & vbTab & "FeedA" & vbTab & "FeedB", Recorded("SetDataFeed")(0))
        ' The Boolean is recorded in lowercase, as "true".
        Assert.Equal("17" & vbTab & "true", Recorded("SetTradeType")(0))
        ' Tabs are replaced with spaces only to keep the expected text readable; dates are
        ' recorded in sortable ISO form and the enum as its integer value.
        Assert.Equal("17 Broker Acct IBM US NYSE " & CInt(enuSymbolType.enuStock) & " 2026-01-05T00:00:00 2026-01-09T00:00:00 100.5 110.25 975", Recorded("SavePosition")(0).Replace(vbTab, " "))
        Assert.Contains(vbTab & CInt(IOrder.enuOrderAction.Sell) & vbTab & CInt(IOrder.enuOrderType.Limit) & vbTab & "100" & vbTab & "110.25" & vbTab & "1" & vbTab & "11024", Recorded("SavePositionTransaction")(0))
    End Sub

    <Fact>
    Public Sub DataSettingsAndCorrectionsComeFromTheService()
        ' Settings are name-tab-value lines. Each correction line is tab-separated, with the
        ' correction's own date first and the date of the corrected data seventh.
        Dim oWebComm As CWebComm = StartWebComm("settings.txt", "Server" & vbTab & "data1" & vbLf & "Port" & vbTab & "4000", _
            "corrections.txt", "2026-01-10" & vbTab & "IBM" & vbTab & "NYSE" & vbTab & "1" & vbTab & "US" & vbTab & "3" & vbTab & "2025-12-01" & vbLf & _
                               "2026-01-02" & vbTab & "MSFT" & vbTab & "NASDAQ" & vbTab & "1" & vbTab & "US" & vbTab & "3" & vbTab & "2025-11-01")
        Dim oSettings As Specialized.StringDictionary = oWebComm.GetOmniDataSettings()
        ' Two setting lines give exactly two dictionary entries.
        Assert.Equal(2, oSettings.Count)
        Assert.Equal("4000", oSettings("Port"))

        Dim dMostRecent As Date
        Dim oCorrections As List(Of CDataCorrection) = oWebComm.GetOmniDataCorrections(#1/5/2026#, dMostRecent)
        ' Only the correction dated after the date passed is returned; the other line is older and
        ' is skipped.
        Assert.Equal(1, oCorrections.Count)
        Assert.Equal("IBM", oCorrections(0).Symbol)
        Assert.Equal(#12/1/2025#, oCorrections(0).Date)
        ' dMostRecent gets the newest correction date, taken from the first field of the returned
        ' line.
        Assert.Equal(#1/10/2026#, dMostRecent)
    End Sub

    <Fact>
    Public Sub NewMessagesAreShownOnce()
        ' Client 17 has three message lines, of types 2, 2 and 3; the line for client 99 must be
        ' ignored.
        Dim oWebComm As CWebComm = StartWebComm("messages.txt", "17" & vbTab & "2" & vbLf & "17" & vbTab & "2" & vbLf & "17" & vbTab & "3" & vbLf & "99" & vbTab & "1")
        ' The main program's window stands at 200,100 and is 800x600.
        Dim oSignalWatch As New CFake(GetType(IOTSignalWatch), Function(o) New Object() {Nothing, New CWindow()})
        ' Option Strict Off lets the proxy, typed as Object, be assigned to the interface without
        ' a cast.
        Dim oWatch As IOTSignalWatch = oSignalWatch.GetTransparentProxy()
        Dim sIni As String = Path.Combine(msData, "ot.otd")

        ' Both checks use the same settings file and client; the second check must open no second
        ' window.
        oWebComm.CheckForNewMessages(oWatch, sIni, "http://127.0.0.1/messages?c=", 17)
        oWebComm.CheckForNewMessages(oWatch, sIni, "http://127.0.0.1/messages?c=", 17)

        ' Single throws if the notification is missing or was opened twice.
        Dim oNotify As frmMessageNotify = Application.OpenForms.OfType(Of frmMessageNotify)().Single()
        Try
            ' The signal-watch proxy is asked for the main window only once, for the one
            ' notification shown.
            Assert.Equal(1, oSignalWatch.Calls.Count)
            ' The notification sits in the main window's bottom-right corner: 200 + 800 = 1000
            ' across and 100 + 600 = 700 down, less its own size.
            Assert.Equal(New Point(1000 - oNotify.Width, 700 - oNotify.Height), oNotify.Location)
            ' LinkLabel inherits from Label, so links are filtered out to reach the plain label
            ' that holds the counts.
            Dim sCounts As String = oNotify.Controls.OfType(Of Label)().First(Function(o) Not TypeOf o Is LinkLabel).Text
            ' The two type-2 lines count as subscriptions, the type-3 line as administrative, and
            ' nothing as offers.
            Assert.Contains("Subscriptions: 2", sCounts)
            Assert.Contains("Administrative: 1", sCounts)
            Assert.Contains("Offers: 0", sCounts)
        Finally
            ' Closing in Finally keeps the form out of the OpenForms lookups that later tests
            ' make.
            oNotify.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AServerThatDoesNotAnswerTimesOut()
        ' The listener accepts connections but never reads or answers them, so the program's
        ' request hangs until its own timeout.
        Dim oSilent As New TcpListener(IPAddress.Loopback, 0)
        oSilent.Start()
        SetServiceAddress("OTWebService", CType(oSilent.LocalEndpoint, IPEndPoint).Port)
        ' Stored in the field so Dispose disposes it even when an assert fails.
        moWebComm = New CWebComm()
        Try
            Dim oWatch As Stopwatch = Stopwatch.StartNew()
            ' No login date comes back once its 5 seconds have passed.
            Assert.Equal(Date.MinValue, moWebComm.LoginUser("Feed", "ann", "RT", "OT2009", "14.3", "1", "Linux", "PC1", "s1", "h1", "c1", ""))
            ' The wide range allows for a slow machine around the five-second timeout, while still
            ' failing if the call returns at once or waits far longer.
            Assert.InRange(oWatch.Elapsed.TotalSeconds, 4.5, 15)
        Finally
            ' The silent listener is stopped here, since moServer does not hold it.
            oSilent.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The FOLIOfn service's stand-in on a user (ann, pw1) whose account A1 holds $6000 cash and folio F1
    ''' (Growth) of IBM and MSFT, $1000 each; the account window opened as the program opens it,
    ''' and the login tried with sPassword. sAccount and sFolio are added to the user's accounts and to the folios.
    ''' </summary>
    Private Function LogIn(ByVal sPassword As String, Optional ByVal sAccount As String = "", Optional ByVal sFolio As String = "") As frmFolioView
        ' The account's value is 6000 cash plus IBM at 10 × 100 and MSFT at 20 × 50, $8000 in all;
        ' sAccount goes inside the user element and sFolio after the first folio.
        File.WriteAllText(Path.Combine(msData, "folio.xml"), "<folioData xmlns=""http://foliofn.com/ws""><user loginId=""ann"" password=""pw1"">" & _
            "<account accountNumber=""A1"" accountName=""Ann""><cash>6000</cash><folios><folioNumber>F1</folioNumber></folios></account>" & sAccount & "</user>" & _
            "<folio><folioName>Growth</folioName><folioNumber>F1</folioNumber><accountNumber>A1</accountNumber><holdings>" & _
            "<holding symbol=""IBM"" companyName=""IBM Corp"" quantity=""10"" costBasis=""900"" price=""100"" weight=""50"" />" & _
            "<holding symbol=""MSFT"" companyName=""Microsoft"" quantity=""20"" costBasis=""1200"" price=""50"" weight=""50"" /></holdings></folio>" & sFolio & "</folioData>")
        StartFolioServer()
        Dim sIni As String = Path.Combine(msData, "ot.otd")
        Dim oIni As New BradaTia.CIni(sIni, "FolioFN")
        ' A three-second connection timeout is saved in the options section of ot.otd before the
        ' account window reads its settings.
        oIni.SaveData("FolioFN Options", "ConnectionTimeout", 3)
        ' Disposing the CIni releases the file before the account window opens it.
        oIni.Dispose()

        ' Every broker call is answered with Nothing and recorded in Calls.
        moFocusList = New CFake(GetType(INSBrokerComm), Function(o) New Object() {Nothing})
        ' Declared first so the answer function can hand back this same proxy when GetSymbol is
        ' called.
        Dim oSymbol As CFake = Nothing
        oSymbol = New CFake(GetType(INSSymbol), Function(o) New Object() {If(o.MethodName = "GetSymbol", oSymbol.GetTransparentProxy(), _
            If(o.MethodName = "get_SymbolType", CObj(enuSymbolType.enuSymbolTypeStock), If(o.MethodName = "get_Country", "US", If(o.MethodName.StartsWith("get_") OrElse o.MethodName = "GetString", "", Nothing))))})
        ' The account window is opened just as the program opens it, with the two proxies and the
        ' settings file in msData.
        Call New CFOLIOfnLib().ShowFolioManager(moFocusList.GetTransparentProxy(), oSymbol.GetTransparentProxy(), sIni)
        moFolioView = Application.OpenForms.OfType(Of frmFolioView)().Single()
        moFolioView.txtUserID.Text = "ann"
        moFolioView.txtPassword.Text = sPassword
        ' PerformClick runs the login handler synchronously, so the grids are filled when this
        ' returns.
        moFolioView.cmdLogin.PerformClick()
        Return moFolioView
    End Function

    ''' <summary>
    ''' The brokerage database as shipped, with no saved positions (other tests make the file anew).
    ''' </summary>
    Private Shared Sub ClearSavedPositions()
        Dim sPositions As String = BradaTia.modAppUtils.AppPath() & "\Brokerage\Brokerage.otd"
        Call New BradaTia.CIni(sPositions, "INI").Dispose()
        Dim oPositions As DAO.Database = New DAO.DBEngine().OpenDatabase(sPositions)
        ' The table is made if the database lacks it and then emptied, so saved positions start
        ' with no rows.
        oPositions.Execute("CREATE TABLE IF NOT EXISTS [FolioPositions] ([Symbol] TEXT(50) NOT NULL, [Country] TEXT(10), [Exchange] TEXT(20), [SymbolType] INTEGER, [AccountNumber] TEXT(50) NOT NULL, " & _
            "[FolioNumber] TEXT(50) NOT NULL, [Position] INTEGER, [TargetPercentage] REAL, [TargetPercentageSaved] REAL, [PurchaseDate] DATETIME)")
        oPositions.Execute("DELETE FROM [FolioPositions]")
        oPositions.Close()
    End Sub

    Private Shared Function Shown(ByVal oGrid As DataGridView, ByVal sColumn As String) As String
        ' Column values of the grid's bound rows in display order, joined by commas; an empty grid
        ' gives an empty string, as the cancel test relies on.
        Return String.Join(",", oGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(o) CType(o.DataBoundItem, DataRowView).Item(sColumn)))
    End Function

    ''' <summary>
    ''' The service's folio orders as its data file now holds them.
    ''' </summary>
    Private Function ServiceOrders() As List(Of WSFOLIOfn.folioOrderStatus)
        ' The file is closed when Using ends, after the whole service data file has been read back
        ' through the server's own serializer.
        Using oFile As New FileStream(Path.Combine(msData, "folio.xml"), FileMode.Open)
            Return CType(New Xml.Serialization.XmlSerializer(GetType(FolioServer.CFolioData)).Deserialize(oFile), FolioServer.CFolioData).Orders
        End Using
    End Function

    <Fact>
    Public Sub FolioLoginWithAWrongPasswordIsRefused()
        Dim oView As frmFolioView = LogIn("wrong")
        Assert.Contains("Login Failure", oView.lblStatus.Text)
        ' A refused login binds no data to the accounts grid.
        Assert.Null(oView.grdAccounts.DataSource)

        ' A fault whose message comes in parts is reported once.
        Dim sError As String = Nothing
        Dim oFault As New Microsoft.Web.Services3.SoapEnvelope
        ' The fault message is split across two child elements.
        oFault.LoadXml("<Envelope><Body><Fault><message><a>Folio </a><b>closed</b></message></Fault></Body></Envelope>")
        ' The input filter is given this fault directly, with the error callback capturing what it
        ' reports.
        Call New CFOLIOfnAssertion("ann", "pw1", Sub(s) sError = s).CreateClientInputFilter(Nothing).ProcessMessage(oFault)
        ' The parts are joined into one text with a line break, and the callback is called once
        ' rather than once per part.
        Assert.Equal("Folio closed" & vbCrLf, sError)
    End Sub

    <Fact>
    Public Sub FolioViewShowsAccountsFoliosAndHoldings()
        Dim oIni As New BradaTia.CIni(Path.Combine(msData, "ot.otd"), "FolioFN")
        ' SaveLogin is set before the login runs, so a successful login must store the password in
        ' the same file.
        oIni.SaveData("FolioFN Options", "SaveLogin", True)
        Dim oView As frmFolioView = LogIn("pw1")
        Assert.Equal("A1", Shown(oView.grdAccounts, "Account Number"))
        ' 6000 cash + 1000 IBM + 1000 MSFT = 8000.
        Assert.Equal("8000", Shown(oView.grdAccounts, "Total Value"))
        Assert.Equal("Growth", Shown(oView.grdFolios, "Folio Name"))
        Assert.Equal("IBM,MSFT", Shown(oView.grdHoldings, "Symbol"))
        ' Each holding's $1000 of the account's $8000 is 12.5 %.
        Assert.Equal("12.5,12.5", Shown(oView.grdHoldings, "Current %"))
        ' The first broker call sets the focus-list position for IBM.
        Assert.Contains("SetPositionInFL(IBM,", moFocusList.Calls(0))
        Assert.Equal("pw1", oIni.LoadData("FolioFN", "Password", ""))
        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' With a second account A2 ($1000 cash, folio F2 of IBM $1000), folio F1 holds 25 % of A1's $8000.
    ''' </summary>
    <Fact>
    Public Sub FolioShareIsTakenOfItsOwnAccount()
        ' A2 is worth 1000 cash + 10 × 100 = $2000. F1's $2000 is 25 % of A1's $8000; taken of
        ' both accounts' $10000 it would be 20 %.
        Dim oView As frmFolioView = LogIn("pw1", "<account accountNumber=""A2"" accountName=""Bob""><cash>1000</cash><folios><folioNumber>F2</folioNumber></folios></account>", _
            "<folio><folioName>Income</folioName><folioNumber>F2</folioNumber><accountNumber>A2</accountNumber><holdings><holding symbol=""IBM"" quantity=""10"" price=""100"" /></holdings></folio>")
        Assert.Equal("25", Shown(oView.grdFolios, "Asset %"))
    End Sub

    <Fact>
    Public Sub FolioBuyPlacesAnOrderForItsTarget()
        Dim oView As frmFolioView = LogIn("pw1")
        oView.txtSymbol.Text = "AAPL"
        oView.txtTarget.Text = "10"
        ' No holding is selected; the order is built from the symbol and target boxes.
        oView.cmdBuy.PerformClick()

        ' 10 % of the account's $8000.
        Dim oOrder As WSFOLIOfn.instrumentOrderStatus = ServiceOrders().Single().instrumentOrders.Single()
        Assert.Equal("AAPL", oOrder.symbol)
        Assert.Equal(WSFOLIOfn.orderIntention.BUY_TO_OPEN, oOrder.intention)
        ' 10 % of $8000 = $800.
        Assert.Equal(800D, oOrder.amount)
        Assert.Equal("AAPL", Shown(oView.grdOrders, "Symbol"))
        Assert.Equal("Pending", Shown(oView.grdOrders, "Status"))
    End Sub

    <Fact>
    Public Sub FolioRebalanceSellsDownToTheNewTarget()
        Dim oView As frmFolioView = LogIn("pw1")
        ' The first row is IBM.
        CType(oView.grdHoldings, DataGridView).Rows(0).Cells("Target %").Value = 10.0F
        oView.cmdRebalance.PerformClick()

        ' IBM's $1000 down to 10 % of $8000; MSFT stays at its 12.5 %.
        Dim oOrder As WSFOLIOfn.instrumentOrderStatus = ServiceOrders().Single().instrumentOrders.Single()
        Assert.Equal("IBM", oOrder.symbol)
        Assert.Equal(WSFOLIOfn.orderIntention.SELL_TO_CLOSE, oOrder.intention)
        ' $1000 − 10 % × $8000 = $200 to sell.
        Assert.Equal(200D, oOrder.amount)
    End Sub

    <Fact>
    Public Sub FolioCancelCancelsThePendingOrder()
        Dim oView As frmFolioView = LogIn("pw1")
        oView.txtSymbol.Text = "AAPL"
        ' No target is typed, yet the buy still leaves a pending order to cancel.
        oView.cmdBuy.PerformClick()
        Assert.Equal("AAPL", Shown(oView.grdOrders, "Symbol"))

        oView.cmdCancelOrders.PerformClick()
        ' The service's one order is marked cancelled in its data file, and the orders grid is
        ' emptied.
        Assert.Equal(WSFOLIOfn.orderStateType.CANCELED, ServiceOrders().Single().orderState.Value)
        Assert.Equal("", Shown(oView.grdOrders, "Symbol"))
    End Sub

    <Fact>
    Public Sub FolioAccountFromTheToolsMenuShowsTheSampleUsersHoldings()
        DemoFromTheToolsMenu(Sub() Assert.Equal("IBM,MSFT", Shown(moFolioView.grdHoldings, "Symbol")))
    End Sub

    <Fact>
    Public Sub FolioTargetTypedIntoTheHoldingsGridIsKeptAndRebalanced()
        DemoFromTheToolsMenu(Sub()
                                 Dim oGrid As DataGridView = moFolioView.grdHoldings
                                 TypeTarget(oGrid, "0")
                                 ' A 0 target is refused with this message, and the cell does not
                                 ' keep it.
                                 Assert.Equal("A target must be above 0 and at most 100.", moFolioView.lblStatus.Text)
                                 TypeTarget(oGrid, "20")
                                 ' IBM keeps 20; MSFT's target stays at its current 12.5.
                                 Assert.Equal("20,12.5", Shown(oGrid, "Target %"))
                                 moFolioView.cmdRebalance.PerformClick()

                                 ' IBM's $1000 up to 20 % of the account's $8000 ($6000 cash, IBM and MSFT $1000 each); MSFT stays at its 12.5 %.
                                 Dim oOrder As WSFOLIOfn.instrumentOrderStatus = ServiceOrders().Single().instrumentOrders.Single()
                                 Assert.Equal("IBM", oOrder.symbol)
                                 Assert.Equal(WSFOLIOfn.orderIntention.BUY_TO_OPEN, oOrder.intention)
                                 ' 20 % × $8000 = $1600, less IBM's $1000 = $600 to buy.
                                 Assert.Equal(600D, oOrder.amount)
                             End Sub)
    End Sub

    ''' <summary>
    ''' Types sTarget into the first holding's Target % cell and presses Enter.
    ''' </summary>
    Private Shared Sub TypeTarget(ByVal oGrid As DataGridView, ByVal sTarget As String)
        ' Making the cell current is what lets BeginEdit open an editor on it.
        oGrid.CurrentCell = oGrid.Rows(0).Cells("Target %")
        oGrid.BeginEdit(True)
        oGrid.EditingControl.Text = sTarget
        ' ProcessDialogKey is not public, so it is called through reflection to commit the edit as
        ' a real Enter key would.
        GetType(DataGridView).GetMethod("ProcessDialogKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, New Object() {Keys.Enter})
        ' Pending window messages are handled, so the edit handlers run before the caller's
        ' asserts.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The program started, Tools > FOLIOfn Account opened on the sample data's stand-in, logged in as demo, then fnCheck.
    ''' </summary>
    Private Sub DemoFromTheToolsMenu(ByVal fnCheck As Action)
        ' The sample data sits three directories above the application path and is copied into
        ' this test's own directory.
        File.Copy(Path.Combine(BradaTia.modAppUtils.AppPath(), "..", "..", "..", "stubs", "FolioServer", "folio.xml"), Path.Combine(msData, "folio.xml"))
        StartFolioServer()
        ' Startup returns the main window; Finally disposes it and shuts the program down, even if
        ' fnCheck fails.
        Dim oMain As OTCore2009.mdiMain = OT2009.modStart.Startup()
        Try
            oMain.mnuToolsFolioFN.PerformClick()
            moFolioView = Application.OpenForms.OfType(Of frmFolioView)().Single()
            moFolioView.txtUserID.Text = "demo"
            moFolioView.txtPassword.Text = "demo"
            ' The sample data's user logs in with the demo login and password.
            moFolioView.cmdLogin.PerformClick()
            fnCheck()
        Finally
            oMain.Dispose()
            OT2009.modStart.Shutdown()
        End Try
    End Sub

    ''' <summary>
    ''' What the program hands the library (an interface of ObroVia): each call is noted, and answered
    ''' by fnAnswer with the result and the ByRef values.
    ''' </summary>
    Private Class CFake
        Inherits RealProxy
        ''' <summary>
        ''' Each call as "Method(arg,arg)", with the arguments joined by String.Join.
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)
        ''' <summary>
        ''' Returns the call's result in element 0 and the ByRef values after it.
        ''' </summary>
        Private ReadOnly mfnAnswer As Func(Of IMethodCallMessage, Object())

        Public Sub New(ByVal oType As Type, ByVal fnAnswer As Func(Of IMethodCallMessage, Object()))
            ' RealProxy is built on the interface type, so GetTransparentProxy hands out an object
            ' that implements it.
            MyBase.New(oType)
            mfnAnswer = fnAnswer
        End Sub

        Public Overrides Function Invoke(ByVal oMsg As IMessage) As IMessage
            Dim oCall As IMethodCallMessage = oMsg
            ' The call is recorded before it is answered, so a call whose answer throws still
            ' appears in Calls.
            Calls.Add(oCall.MethodName & "(" & String.Join(",", oCall.Args) & ")")
            Dim avAnswer() As Object = mfnAnswer(oCall)
            ' For {Nothing, window} the call returns Nothing and its first ByRef parameter
            ' receives the window; the answer array must not be empty, or element 0 throws.
            Return New ReturnMessage(avAnswer(0), avAnswer.Skip(1).ToArray(), avAnswer.Length - 1, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    ''' <summary>
    ''' A main window of fixed size and place whose MoveIt does nothing, so the notification's
    ''' position can be worked out from these numbers.
    ''' </summary>
    Private Class CWindow
        Implements IWindowInfo
        Public ReadOnly Property Handle As Integer Implements IWindowInfo.Handle
        Public ReadOnly Property Left As Integer = 200 Implements IWindowInfo.Left
        Public ReadOnly Property Top As Integer = 100 Implements IWindowInfo.Top
        Public ReadOnly Property Width As Integer = 800 Implements IWindowInfo.Width
        Public ReadOnly Property Height As Integer = 600 Implements IWindowInfo.Height
        Public Sub MoveIt(nLeft As Integer, nTop As Integer, nWidth As Integer, nHeight As Integer) Implements IWindowInfo.MoveIt
        End Sub
    End Class

End Class
