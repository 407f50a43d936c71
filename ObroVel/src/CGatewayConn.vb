Imports System.Net
Imports System.Threading
Imports BradaTia.modAppUtils

''' <summary>
''' Client of the OmniData gateway: logs the user in and learns which distribution servers to use.
''' The gateway's address is the "host:port" of GatewaySrv in the feed's INI file (section OmniData).
''' </summary>
Friend Class CGatewayConn

    ''' <summary>
    ''' Holds the open gateway link between Login and Disconnect; it is Nothing before the first
    ''' login and after each Disconnect, which Disconnect checks to return early.
    ''' </summary>
    Private moConnection As CConnection
    ''' <summary>
    ''' Stays empty until Login reads GatewaySrv. It is set before the connection is opened, so Host
    ''' names the gateway even when connecting or logging in fails.
    ''' </summary>
    Private msHost As String = ""
    Private mnEODMode As enuEODDataMode
    Private msUser As String
    Private msPassword As String
    Private moConnectThread As CThread
    ''' <summary>
    ''' The one pending result that ConnectThread fills. BeginConnect replaces it, and AbortConnect
    ''' and EndConnect clear it.
    ''' </summary>
    Private moConnectResult As CLoginResult

    Public ReadOnly Property Host() As String
        Get
            Return msHost
        End Get
    End Property

    Public Function BeginConnect(ByVal nEODMode As enuEODDataMode, ByVal sUser As String, ByVal sPassword As String, ByVal oCallback As AsyncCallback, ByVal oState As Object) As IAsyncResult
        ' Stops any connect still running and drops its result before the new credentials and
        ' result are stored, so only one connect is pending at a time.
        AbortConnect()
        mnEODMode = nEODMode
        msUser = sUser
        msPassword = sPassword
        moConnectResult = New CLoginResult(oState, oCallback)
        moConnectThread = New CThread("", "Connect Gateway", AddressOf ConnectThread, True)
        CThreadPool.AddThread(moConnectThread)
        Return moConnectResult
    End Function

    Public Sub EndConnect(ByVal oResult As IAsyncResult, ByRef oLoginResult As CLoginResult)
        ' Blocks on the completion event until ConnectThread signals it. If the result is already
        ' complete, this returns at once.
        If Not oResult.IsCompleted Then oResult.AsyncWaitHandle.WaitOne()
        CThreadPool.RemoveThread(moConnectThread)
        moConnectThread = Nothing
        moConnectResult = Nothing
        ' Rethrows the exception the worker thread stored, now on the caller's thread, so a failed
        ' login never reaches oLoginResult.
        DirectCast(oResult, CNSAsyncResult).CheckForError()
        oLoginResult = DirectCast(oResult, CLoginResult)
    End Sub

    Public Sub AbortConnect()
        If moConnectThread IsNot Nothing Then
            moConnectThread.StopThread()
            CThreadPool.RemoveThread(moConnectThread)
            moConnectThread = Nothing
        End If
        moConnectResult = Nothing
    End Sub

    Public Sub Disconnect()
        If moConnection Is Nothing Then Exit Sub
        Dim oOutput As New CBinaryData
        oOutput.Type = enuDataCommand.enuLogout
        ' Logout is queued only while the link is still up. The link is closed and dropped either
        ' way, so calling Disconnect twice is harmless.
        If moConnection.Connected Then moConnection.QueueOutput(oOutput)
        moConnection.Disconnect()
        moConnection = Nothing
    End Sub

    Private Sub ConnectThread()
        ' Keeps its own reference, because AbortConnect or EndConnect may set moConnectResult to
        ' Nothing while the login runs.
        Dim oResult As CLoginResult = moConnectResult
        Try
            Login(oResult)
        Catch oThrdEx As ThreadAbortException
            Exit Sub
        Catch ex As Exception
            oResult.Exception = ex
        End Try
        oResult.InvokeCallback()
        oResult.SignalCompletion()
    End Sub

    ''' <summary>
    ''' Sends the user and password (encrypted) and reads the distribution servers, ports and cookies
    ''' and the administrator message that the gateway answers with.
    ''' </summary>
    Private Sub Login(ByVal oResult As CLoginResult)
        Dim sGateway As String = LoadStringFromIni(gsNirvanaINI, "OmniData", "GatewaySrv", "")
        ' Rejects a missing colon (-1) and an empty host (colon at 0). For "host:7000", msHost is
        ' "host" and the port is 7000. A port that is not a number makes Integer.Parse throw, and
        ' that exception is stored on the result.
        If sGateway.IndexOf(":"c) < 1 Then
            Throw New CNSException(enuNSError.enuNotConnected, TL("No gateway server set: GatewaySrv=host:port in section OmniData of %1.", gsNirvanaINI))
        End If
        msHost = sGateway.Substring(0, sGateway.IndexOf(":"c))

        ' Closes any earlier link, sending its logout, before the first resolved address of the
        ' host is dialled.
        Disconnect()
        moConnection = New CConnection("", New IPEndPoint(Dns.Resolve(msHost).AddressList(0), Integer.Parse(sGateway.Substring(sGateway.IndexOf(":"c) + 1))))
        moConnection.ConnectTimeout = 60
        moConnection.Connect()

        Dim oOutput As New CBinaryData
        With oOutput
            .Type = enuDataCommand.enuLogin
            ' User and password travel encrypted. The product, versions, EOD mode and protocol
            ' version go in numbered fields that the gateway reads by number.
            .SetByteArray(1, EncryptTripleDES(msUser))
            .SetByteArray(2, EncryptTripleDES(msPassword))
            .SetString(3, GetProductName)
            .SetString(4, GetEXEVersion)
            .SetString(6, GetAssemblyVersion)
            .SetByte(21, mnEODMode)
            .SetString(5, OMNIDATA_PROTOCOL_VERSION.ToString)
        End With
        moConnection.QueueOutput(oOutput)

        Dim oInput As CBinaryData = Nothing
        ' Notifications are skipped, and the first other message is taken as the login answer.
        ' Each read waits up to 60 seconds.
        Do
            moConnection.ReadInput(TimeSpan.FromSeconds(60), oInput)
        Loop While oInput.Type = enuDataCommand.enuNotification

        ' Byte 20 carries the gateway's error code, and any value other than enuNoError fails the
        ' login with the host and the code's text.
        Dim eErr As enuNSError = CType(oInput.GetByte(20), enuNSError)
        If eErr <> enuNSError.enuNoError Then
            Throw New CNSException(eErr, String.Format("{0}: Logon into Gateway server failed: {1}", msHost, CNSException.ErrorCodeToString(eErr)))
        End If
        With oResult
            .asDistrServers = oInput.GetStringArray(22)
            .anDistrPorts = oInput.GetIntArray(23)
            .anDistrCookies = oInput.GetIntArray(24)
            ' The admin message fields 25 to 28 are read only when field 25 is present. Otherwise
            ' the text stays empty and MustDisplayMsg returns False.
            If oInput.FindField(25) Then
                .nMessageId = oInput.GetInt(25)
                .sAdminMsgTitle = oInput.GetString(26)
                .sAdminMsgText = oInput.GetString(27)
                .nMessageFrequency = CType(oInput.GetByte(28), enuMessageFrequency)
            End If
        End With
        Log("Successfully logged into the Gateway server ({0}).", msHost)
    End Sub

    ''' <summary>
    ''' What the gateway answered a login with.
    ''' </summary>
    Friend Class CLoginResult
        Inherits CNSAsyncResult

        Public asDistrServers() As String
        Public anDistrPorts() As Integer
        Public anDistrCookies() As Integer
        Public nMessageId As Integer
        Public sAdminMsgTitle As String = ""
        Public sAdminMsgText As String = ""
        Public nMessageFrequency As enuMessageFrequency
        ''' <summary>
        ''' This flag belongs to one result object. Each BeginConnect creates a new one, so it
        ''' starts False after every login.
        ''' </summary>
        Private mbMessageDisplayed As Boolean

        Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback)
            MyBase.New(oState, oCallback)
        End Sub

        ''' <summary>
        ''' A message is shown at every login, or once when its frequency says so.
        ''' </summary>
        Public Function MustDisplayMsg() As Boolean
            ' With non-empty text and enuOnce, this returns True until SetMessageDisplayed is
            ' called, then False. Empty text always gives False.
            Return sAdminMsgText.Length > 0 AndAlso (nMessageFrequency = enuMessageFrequency.enuEveryLogin OrElse (nMessageFrequency = enuMessageFrequency.enuOnce AndAlso Not mbMessageDisplayed))
        End Function

        Public Sub SetMessageDisplayed()
            mbMessageDisplayed = True
        End Sub
    End Class

End Class
