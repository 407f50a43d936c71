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

''' <summary>
''' The program's web services against their stand-ins under stubs/, each started here on a free
''' loopback port: CWebComm (OTWebServer) and the FOLIOfn account (FolioServer). The services'
''' addresses are the [WebServices] entries of AppPath\Database\OTWeb.ini.
''' </summary>
Public Class WebServicesTests
    Implements IDisposable

    Private ReadOnly msData As String = Path.Combine(Path.GetTempPath(), "otweb" & Guid.NewGuid().ToString("N"))
    Private moServer As HttpListener
    Private moWebComm As CWebComm

    Public Sub New()
        modMain.gbAutoTesting = True
        Directory.CreateDirectory(msData)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If moWebComm IsNot Nothing Then moWebComm.Dispose()
        If moServer IsNot Nothing Then moServer.Close()
        Directory.Delete(msData, True)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim oListener As New TcpListener(IPAddress.Loopback, 0)
        oListener.Start()
        FreePort = CType(oListener.LocalEndpoint, IPEndPoint).Port
        oListener.Stop()
    End Function

    ''' <summary>
    ''' Points the program's setting sKey at http://127.0.0.1:nPort/.
    ''' </summary>
    Friend Shared Sub SetServiceAddress(ByVal sKey As String, ByVal nPort As Integer)
        Dim sIni As String = Path.Combine(BradaTia.modAppUtils.AppPath(), "Database", "OTWeb.ini")
        Dim asLines As List(Of String) = If(File.Exists(sIni), File.ReadAllLines(sIni).Where(Function(s) Not s.StartsWith(sKey & "=")).ToList(), New List(Of String))
        If Not asLines.Contains("[WebServices]") Then asLines.Add("[WebServices]")
        asLines.Insert(asLines.IndexOf("[WebServices]") + 1, sKey & "=http://127.0.0.1:" & nPort & "/")
        Directory.CreateDirectory(Path.GetDirectoryName(sIni))
        File.WriteAllLines(sIni, asLines)
    End Sub

    ''' <summary>
    ''' The web service's stand-in on its data files, and the program's CWebComm pointed at it.
    ''' </summary>
    Private Function StartWebComm(ByVal ParamArray asFiles() As String) As CWebComm
        For i As Integer = 0 To asFiles.Length - 1 Step 2
            File.WriteAllText(Path.Combine(msData, asFiles(i)), asFiles(i + 1))
        Next
        Dim nPort As Integer = FreePort()
        moServer = OTWebServer.modServer.Start(nPort, msData)
        SetServiceAddress("OTWebService", nPort)
        moWebComm = New CWebComm()
        Return moWebComm
    End Function

    Private Function Recorded(ByVal sOperation As String) As String()
        Return File.ReadAllLines(Path.Combine(msData, sOperation & ".txt"))
    End Function

    <Fact>
    Public Sub AgreementsAnswerFromTheUserFile()
        Dim oWebComm As CWebComm = StartWebComm("users.txt", "ann" & vbTab & "pw1" & vbTab & "17" & vbTab & "Ann" & vbTab & "1" & vbTab & "0" & vbLf & _
                                                                 "bob" & vbTab & "pw2" & vbTab & "18" & vbTab & "Bob" & vbTab & "0" & vbTab & "1")
        Assert.True(oWebComm.HasBrokerageAgreement("ann", "pw1"))
        Assert.False(oWebComm.HasOmniPilotAgreement("ann", "pw1"))
        Assert.False(oWebComm.HasBrokerageAgreement("bob", "pw2"))
        Assert.True(oWebComm.HasOmniPilotAgreement("bob", "pw2"))
        Assert.False(oWebComm.HasBrokerageAgreement("ann", "wrong"))
    End Sub

    <Fact>
    Public Sub SubscriptionAndRegistrationAreRefused()
        Dim oWebComm As CWebComm = StartWebComm("users.txt", "ann" & vbTab & "pw1" & vbTab & "17" & vbTab & "Ann" & vbTab & "1" & vbTab & "1")
        Dim anItems() As Integer = Nothing
        Assert.False(oWebComm.DoSubscriptionCheck("ann", "pw1", "ANY-KEY"))
        Assert.Equal(0, oWebComm.GetRegList("ann", "pw1", anItems))
        Assert.Empty(anItems)
    End Sub

    <Fact>
    Public Sub LoginAndLogoutAreRecorded()
        Dim oWebComm As CWebComm = StartWebComm()
        Dim dLogin As Date = oWebComm.LoginUser("Feed", "ann", "RT", "OT2009", "14.3", "1", "Linux", "PC1", "s1", "h1", "c1", "")
        Assert.True(Math.Abs((Date.Now - dLogin).TotalMinutes) < 1)
        oWebComm.LogoutUser("Feed", "ann", dLogin, 2, New Short() {1, 2}, New Short() {3, 3}, New Short() {1, 5})
        Assert.StartsWith("Feed" & vbTab & "ann" & vbTab & "RT" & vbTab & "OT2009", Recorded("LoginUser")(0))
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
        Assert.Equal("17" & vbTab & "true", Recorded("SetTradeType")(0))
        Assert.Equal("17 Broker Acct IBM US NYSE " & CInt(enuSymbolType.enuStock) & " 2026-01-05T00:00:00 2026-01-09T00:00:00 100.5 110.25 975", Recorded("SavePosition")(0).Replace(vbTab, " "))
        Assert.Contains(vbTab & CInt(IOrder.enuOrderAction.Sell) & vbTab & CInt(IOrder.enuOrderType.Limit) & vbTab & "100" & vbTab & "110.25" & vbTab & "1" & vbTab & "11024", Recorded("SavePositionTransaction")(0))
    End Sub

    <Fact>
    Public Sub DataSettingsAndCorrectionsComeFromTheService()
        Dim oWebComm As CWebComm = StartWebComm("settings.txt", "Server" & vbTab & "data1" & vbLf & "Port" & vbTab & "4000", _
            "corrections.txt", "2026-01-10" & vbTab & "IBM" & vbTab & "NYSE" & vbTab & "1" & vbTab & "US" & vbTab & "3" & vbTab & "2025-12-01" & vbLf & _
                               "2026-01-02" & vbTab & "MSFT" & vbTab & "NASDAQ" & vbTab & "1" & vbTab & "US" & vbTab & "3" & vbTab & "2025-11-01")
        Dim oSettings As Specialized.StringDictionary = oWebComm.GetOmniDataSettings()
        Assert.Equal(2, oSettings.Count)
        Assert.Equal("4000", oSettings("Port"))

        Dim dMostRecent As Date
        Dim oCorrections As List(Of CDataCorrection) = oWebComm.GetOmniDataCorrections(#1/5/2026#, dMostRecent)
        Assert.Equal(1, oCorrections.Count)
        Assert.Equal("IBM", oCorrections(0).Symbol)
        Assert.Equal(#12/1/2025#, oCorrections(0).Date)
        Assert.Equal(#1/10/2026#, dMostRecent)
    End Sub

    <Fact>
    Public Sub NewMessagesAreShownOnce()
        Dim oWebComm As CWebComm = StartWebComm("messages.txt", "17" & vbTab & "2" & vbLf & "17" & vbTab & "2" & vbLf & "17" & vbTab & "3" & vbLf & "99" & vbTab & "1")
        Dim oSignalWatch As New CFakeSignalWatch
        Dim oWatch As IOTSignalWatch = oSignalWatch.GetTransparentProxy()
        Dim sIni As String = Path.Combine(msData, "ot.otd")

        oWebComm.CheckForNewMessages(oWatch, sIni, "http://127.0.0.1/messages?c=", 17)
        oWebComm.CheckForNewMessages(oWatch, sIni, "http://127.0.0.1/messages?c=", 17)

        Dim oNotify As frmMessageNotify = Application.OpenForms.OfType(Of frmMessageNotify)().Single()
        Try
            Assert.Equal(1, oSignalWatch.mnCalls)
            Assert.Equal(New Point(1000 - oNotify.Width, 700 - oNotify.Height), oNotify.Location)
            Dim sCounts As String = oNotify.Controls.OfType(Of Label)().First(Function(o) Not TypeOf o Is LinkLabel).Text
            Assert.Contains("Subscriptions: 2", sCounts)
            Assert.Contains("Administrative: 1", sCounts)
            Assert.Contains("Offers: 0", sCounts)
        Finally
            oNotify.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AServerThatDoesNotAnswerTimesOut()
        Dim oSilent As New TcpListener(IPAddress.Loopback, 0)
        oSilent.Start()
        SetServiceAddress("OTWebService", CType(oSilent.LocalEndpoint, IPEndPoint).Port)
        moWebComm = New CWebComm()
        Try
            Dim oWatch As Stopwatch = Stopwatch.StartNew()
            ' The check lets the user in when the service can't be reached, after its 5 seconds.
            Assert.True(moWebComm.DoSubscriptionCheck("ann", "pw1", "KEY"))
            Assert.InRange(oWatch.Elapsed.TotalSeconds, 4.5, 15)
        Finally
            oSilent.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The main program as CWebComm sees it: its main window stands at 200,100 and is 800x600.
    ''' </summary>
    Private Class CFakeSignalWatch
        Inherits RealProxy
        Public mnCalls As Integer

        Public Sub New()
            MyBase.New(GetType(IOTSignalWatch))
        End Sub

        Public Overrides Function Invoke(ByVal oMsg As IMessage) As IMessage
            Dim oCall As IMethodCallMessage = oMsg
            If oCall.MethodName <> "MainWindowDetails" Then Throw New NotSupportedException(oCall.MethodName)
            mnCalls += 1
            Return New ReturnMessage(Nothing, New Object() {New CWindow()}, 1, oCall.LogicalCallContext, oCall)
        End Function
    End Class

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
