' Manages a client session with a distribution server over a CConnection and carries out four
' kinds of request on it: login, single-day quotes, price history and quote-file downloads. Each
' request builds a CBinaryData message, queues and flushes it, then blocks in GetInput until a
' reply that is not a notification arrives or the timeout passes. Each kind has a synchronous form
' and a Begin/End/Abort form. The Begin form stores its arguments in a nested CNSAsyncResult
' subclass and a field, then starts a pool CThread whose body calls the same internal routine; End
' waits, unregisters the thread and rethrows any stored error. The connection, timeouts, cookies
' and progress counters are shared fields, so Connect must succeed before other requests, and only
' one request of each kind is tracked at a time.
Imports ObroVia
Imports ObroVia.modOTError
Imports BradaTia.modAppUtils
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Tracks at most one worker thread and result per request kind; each Begin call aborts the
''' previous one of its kind before starting a new worker.
''' </summary>
Friend Class CDistributionConn

  ''' <summary>
  ''' Declared WithEvents so the FileReceiveProgress handler below attaches to every new CConnection
  ''' assigned here and detaches when the field is set to Nothing.
  ''' </summary>
  Private WithEvents moConnection As CConnection

  ''' <summary>
  ''' Set True only after a successful login reply; cleared by Logout, Disconnect and any failed
  ''' keep-alive in CheckConnection.
  ''' </summary>
  Private mbConnected As Boolean
  Private msHost As String = ""
  Private mnPort As Integer
  ''' <summary>
  ''' Reply timeout for login, quote and history requests; BeginConnect fixes it at 30 seconds.
  ''' </summary>
  Private mnTimeout As TimeSpan
  ''' <summary>
  ''' Used only by the background download; the synchronous download passes its own timeout straight
  ''' through.
  ''' </summary>
  Private mnDownloadTimeout As TimeSpan
  Private mnEODMode As enuEODDataMode
  Private msUser As String
  ''' <summary>
  ''' Sent in the login request; replaced by a fixed value when the INI entry overrides the server.
  ''' </summary>
  Private mnSrvCookie As Integer
  ''' <summary>
  ''' Returned by the server in a successful login reply and sent back in the logout message.
  ''' </summary>
  Private mnClientCookie As Integer

  ''' <summary>
  ''' Each Begin call pairs a worker CThread with the result object its thread body fills; the
  ''' thread bodies take no arguments, so they read these fields.
  ''' </summary>
  Private moConnectThread As CThread
  Private moConnectResult As CConnectResult

  Private moHistThread As CThread
  Private moHistResult As CHistoryResult

  Private moQuoteThread As CThread
  Private moQuoteResult As CQuoteResult

  Private moDownloadThread As CThread
  Private moDownloadResult As CDownloadQuoteFilesResult
  ''' <summary>
  ''' Overall size announced by the server for a download; progress is reported as bytes of finished
  ''' files plus the current file's count against this total.
  ''' </summary>
  Private mlTotalBytes As Long
  Private mlTotalBytesReceived As Long
  ''' <summary>
  ''' Byte count of the file currently being received, set by the progress handler and added to the
  ''' running total after each file.
  ''' </summary>
  Private mlNumBytesReceived As Long
  ''' <summary>
  ''' Time of the last successful login or keep-alive reply.
  ''' </summary>
  Private mdLastUpdate As Date
  ''' <summary>
  ''' Reports progress for the whole download rather than for one file.
  ''' </summary>
  Public Event TransferProgress(ByVal oSender As Object, ByVal lTotalBytes As Long, ByVal lNumBytesTransfered As Long)

  Public ReadOnly Property Host() As String
    Get
      Return msHost
    End Get
  End Property
  Public ReadOnly Property Connected() As Boolean
    Get
      Return mbConnected
    End Get
  End Property

#Region " Connection Functions "

  ''' <summary>
  ''' Closes any existing session first, then returns True on success and reports every failure by
  ''' exception, so callers never see False.
  ''' </summary>
  Public Function Connect(ByVal sHost As String, ByVal nPort As Integer, ByVal nEODMode As enuEODDataMode, ByVal sUser As String, ByVal nTimeout As TimeSpan, ByVal nSrvCookie As Integer) As Boolean
    Dim oIP As IPEndPoint
    Dim oAddress As IPAddress
    Dim sDistrSrv As String

    Disconnect()

    ' A non-empty DistrSrv entry in the INI file overrides host, port and server cookie; it must
    ' hold a colon and is split at the first one, so "feedhost:7000" gives host "feedhost" and
    ' port 7000.
    sDistrSrv = LoadStringFromIni(gsNirvanaINI, "OmniData", "DistrSrv", "")
    If sDistrSrv.Length <> 0 Then
      msHost = sDistrSrv.Substring(0, sDistrSrv.IndexOf(":"))
      mnPort = Integer.Parse(sDistrSrv.Substring(sDistrSrv.IndexOf(":") + 1))
      mnSrvCookie = 987654321
    Else
      msHost = sHost
      mnPort = nPort
      mnSrvCookie = nSrvCookie
    End If

    mnTimeout = nTimeout
    msUser = sUser
    mnEODMode = nEODMode

    ' Hosts starting with a digit are first parsed as literal IP addresses and fall back to DNS
    ' when parsing fails, as with a name like "3dfeed"; other hosts always go to DNS, and the
    ' first returned address is used. The host must not be empty, since its first character is
    ' read.
    If Char.IsDigit(msHost.Chars(0)) Then
      Try
        oAddress = IPAddress.Parse(msHost)
      Catch ex As Exception
        oAddress = Dns.Resolve(msHost).AddressList(0)
      End Try
    Else
      oAddress = Dns.Resolve(msHost).AddressList(0)
    End If

    oIP = New IPEndPoint(oAddress, mnPort)
    moConnection = New CConnection("", oIP)
    moConnection.KeepAlive = True
    moConnection.ConnectTimeout = 60
    moConnection.Connect()
    ' On a failed login, the opened socket is closed and dropped before the exception is rethrown,
    ' leaving moConnection Nothing and mbConnected False.
    Try
      Login()
    Catch
      moConnection.Disconnect()
      moConnection = Nothing
      Throw
    End Try

    Return True
  End Function

  ''' <summary>
  ''' Does nothing unless logged in. A pending connect thread is stopped instead of sending a
  ''' logout; otherwise the logout is queued and the thread pauses 250 ms before the socket is
  ''' closed. The Finally block closes the connection and clears the flag even if the abort or
  ''' logout throws.
  ''' </summary>
  Public Sub Disconnect()
    If Not mbConnected Then
      Exit Sub
    End If

    Try
      If Not AbortConnect() Then Logout() : Thread.Sleep(250)
    Finally
      moConnection.Disconnect()
      moConnection = Nothing

      mbConnected = False
    End Try
  End Sub

  ''' <summary>
  ''' Saves the arguments in fields for ConnectThread, which takes no parameters, and uses a fixed
  ''' 30 second reply timeout; the returned CConnectResult is the object to pass to EndConnect.
  ''' </summary>
  Public Function BeginConnect(ByVal sHost As String, ByVal nPort As Integer, ByVal nEODMode As modCommDataFeed.enuEODDataMode, ByVal sUser As String, ByVal nSrvCookie As Integer, ByVal oCallback As AsyncCallback, ByVal oState As Object) As IAsyncResult
    msHost = sHost
    mnPort = nPort
    mnEODMode = nEODMode
    msUser = sUser
    mnSrvCookie = nSrvCookie
    mnTimeout = TimeSpan.FromSeconds(30)

    AbortConnect()

    moConnectResult = New CConnectResult(oState, oCallback)
    moConnectThread = New CThread("", "Connect Distribution", AddressOf ConnectThread, True)
    CThreadPool.AddThread(moConnectThread)
    Return moConnectResult
  End Function

  ''' <summary>
  ''' The worker invokes the callback before SignalCompletion. When EndConnect is called from that
  ''' callback, it skips the wait, which could not finish there; from any other thread it blocks
  ''' until completion and then stops the worker. Either way the thread leaves the pool, and any
  ''' exception stored by the worker is rethrown through CheckForError.
  ''' </summary>
  Public Sub EndConnect(ByVal oResult As IAsyncResult)
    If moConnectThread.Thread IsNot System.Threading.Thread.CurrentThread Then
      If Not oResult.IsCompleted Then oResult.AsyncWaitHandle.WaitOne()
      moConnectThread.StopThread()
    End If

    If moConnectThread IsNot Nothing Then
      CThreadPool.RemoveThread(moConnectThread)
      moConnectThread = Nothing
    End If
    moConnectResult = Nothing

    DirectCast(oResult, CNSAsyncResult).CheckForError()
  End Sub

  ''' <summary>
  ''' Returns True only when a connect thread existed and was stopped; with none it exits with the
  ''' default False. The pending result is cleared in both cases.
  ''' </summary>
  Public Function AbortConnect() As Boolean
    Try
      If moConnectThread Is Nothing Then Exit Function
      moConnectThread.StopThread()
      moConnectThread = Nothing
      Return True
    Finally
      moConnectResult = Nothing
    End Try
  End Function

  ''' <summary>
  ''' Runs the history request on the calling thread with a result that has no callback or state;
  ''' oHistory is handed back through ByRef even when the call returns False.
  ''' </summary>
  Public Function GetHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef oHistory As CHistoryResult) As Boolean
    oHistory = New CHistoryResult(Nothing, Nothing, sSymbol, sCountry, sExchange, nType, dStartDate, dEndDate)
    Return GetHistoryInternal(oHistory)
  End Function

  ''' <summary>
  ''' Aborts any earlier history request, then runs GetHistoryInternal on a new pool thread against
  ''' moHistResult.
  ''' </summary>
  Public Function BeginGetHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal oCallback As AsyncCallback, ByVal oState As Object) As IAsyncResult
    AbortGetHistory()
    moHistResult = New CHistoryResult(oState, oCallback, sSymbol, sCountry, sExchange, nType, dStartDate, dEndDate)
    moHistThread = New CThread("", "Get History", AddressOf HistoryThread, True)
    CThreadPool.AddThread(moHistThread)
    Return moHistResult
  End Function

  ''' <summary>
  ''' Follows the same wait rules as EndConnect; after rethrowing any worker error, it hands back
  ''' the result object cast to CHistoryResult.
  ''' </summary>
  Public Sub EndGetHistory(ByVal oResult As IAsyncResult, ByRef oHistResult As CHistoryResult)
    If moHistThread.Thread IsNot System.Threading.Thread.CurrentThread Then
      If Not oResult.IsCompleted Then oResult.AsyncWaitHandle.WaitOne()
      moHistThread.StopThread()
    End If

    If moHistThread IsNot Nothing Then
      CThreadPool.RemoveThread(moHistThread)
      moHistThread = Nothing
    End If

    moHistResult = Nothing

    DirectCast(oResult, CNSAsyncResult).CheckForError()
    oHistResult = DirectCast(oResult, CHistoryResult)
  End Sub

  Public Sub AbortGetHistory()
    If moHistThread IsNot Nothing Then
      moHistThread.StopThread()
      moHistThread = Nothing
    End If
    moHistResult = Nothing
  End Sub

  ''' <summary>
  ''' Synchronous lookup over nNumSymbols parallel arrays; returns True when at least one symbol got
  ''' a quote, with the per-symbol outcome in oQuote.abSuccess.
  ''' </summary>
  Public Function GetQuote(ByVal asSymbol() As String, ByVal asCountry() As String, ByVal asExchange() As String, ByVal anType() As enuSymbolType, ByVal nNumSymbols As Integer, ByVal dQuoteDate As Date, ByRef oQuote As CQuoteResult) As Boolean
    oQuote = New CQuoteResult(Nothing, Nothing, dQuoteDate, nNumSymbols, asSymbol, asCountry, asExchange, anType)
    Return GetQuotesInternal(oQuote)
  End Function

  ''' <summary>
  ''' Aborts any earlier quote request and starts QuoteThread on a pool thread.
  ''' </summary>
  Public Function BeginGetQuote(ByVal asSymbol() As String, ByVal asCountry() As String, ByVal asExchange() As String, ByVal anType() As enuSymbolType, ByVal nNumSymbols As Integer, ByVal dQuoteDate As Date, ByVal oCallback As AsyncCallback, ByVal oState As Object) As IAsyncResult
    AbortGetQuote()
    moQuoteResult = New CQuoteResult(oState, oCallback, dQuoteDate, nNumSymbols, asSymbol, asCountry, asExchange, anType)
    moQuoteThread = New CThread("", "Get Quote", AddressOf QuoteThread, True)
    CThreadPool.AddThread(moQuoteThread)
    Return moQuoteResult
  End Function

  ''' <summary>
  ''' Follows the same wait rules as EndConnect, then returns the filled CQuoteResult.
  ''' </summary>
  Public Sub EndGetQuote(ByVal oResult As IAsyncResult, ByRef oQuoteResult As CQuoteResult)
    If moQuoteThread.Thread IsNot System.Threading.Thread.CurrentThread Then
      If Not oResult.IsCompleted Then oResult.AsyncWaitHandle.WaitOne()
      moQuoteThread.StopThread()
    End If

    If moQuoteThread IsNot Nothing Then
      CThreadPool.RemoveThread(moQuoteThread)
      moQuoteThread = Nothing
    End If
    moQuoteResult = Nothing
    DirectCast(oResult, CNSAsyncResult).CheckForError()
    oQuoteResult = DirectCast(oResult, CQuoteResult)
  End Sub

  Public Sub AbortGetQuote()
    If moQuoteThread IsNot Nothing Then
      moQuoteThread.StopThread()
      moQuoteThread = Nothing
    End If
    moQuoteResult = Nothing
  End Sub

  ''' <summary>
  ''' Runs the download on the calling thread with the country fixed to "US", whereas
  ''' BeginDownloadQuoteFiles takes the country as a parameter; results come back through oResult.
  ''' </summary>
  Public Sub DownloadQuoteFiles(ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean, _
                                ByVal dLastCompleteDate As Date, ByVal dLastUpdatedDate As Date, _
                                ByVal dFundamentalsDate As Date, ByVal dFundamentalsLastUpdated As Date, ByVal colSubscriptions As CSubscriptionCollection, _
                                ByVal nNumFilesRequest As Integer, ByVal adDateRecorded() As Date, _
                                ByVal asFileNamesRequest() As String, ByVal anFileTypesRequest() As modNSDataStorage.enuFileType, _
                                ByVal asReasonsRequest() As String, ByVal sPath As String, _
                                ByVal sDBVersion As String, ByVal sOSVersion As String, _
                                ByVal dDataCDDate As Date, ByVal nTimeout As TimeSpan, ByRef oResult As CDownloadQuoteFilesResult)
    oResult = New CDownloadQuoteFilesResult(Nothing, Nothing, "US", nSymbolType, bData, dLastCompleteDate, dLastUpdatedDate, dFundamentalsDate, dFundamentalsLastUpdated, colSubscriptions, nNumFilesRequest, adDateRecorded, asFileNamesRequest, anFileTypesRequest, asReasonsRequest, sPath, sDBVersion, sOSVersion, dDataCDDate)
    DownloadQuoteFilesInternal(nTimeout, oResult)
  End Sub

  Public Function BeginDownloadQuoteFiles(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean, _
                                          ByVal dLastCompleteDate As Date, ByVal dLastUpdatedDate As Date, _
                                          ByVal dFundamentalsDate As Date, ByVal dFundamentalsLastUpdated As Date, ByVal colSubscriptions As CSubscriptionCollection, _
                                          ByVal nNumFilesRequest As Integer, ByVal adDateRecorded() As Date, _
                                          ByVal asFileNamesRequest() As String, ByVal anFileTypesRequest() As modNSDataStorage.enuFileType, _
                                          ByVal asReasonsRequest() As String, ByVal sPath As String, _
                                          ByVal sDBVersion As String, ByVal sOSVersion As String, _
                                          ByVal dDataCDDate As Date, _
                                          ByVal nTimeout As TimeSpan, ByVal oCallback As AsyncCallback, ByVal oState As Object) As IAsyncResult
    ' Aborts any earlier download and keeps the timeout in a field for the thread body before
    ' starting the worker.
    AbortDownloadQuoteFiles()

    mnDownloadTimeout = nTimeout
    moDownloadResult = New CDownloadQuoteFilesResult(oState, oCallback, sCountry, nSymbolType, bData, dLastCompleteDate, dLastUpdatedDate, dFundamentalsDate, dFundamentalsLastUpdated, colSubscriptions, nNumFilesRequest, adDateRecorded, asFileNamesRequest, anFileTypesRequest, asReasonsRequest, sPath, sDBVersion, sOSVersion, dDataCDDate)
    moDownloadThread = New CThread("", "Download Quote Files", AddressOf DownloadQuoteFilesThread, False)
    CThreadPool.AddThread(moDownloadThread)

    Return moDownloadResult
  End Function

  ''' <summary>
  ''' Unlike the other End methods, it polls the wait handle every 10 ms and calls DoEvents between
  ''' polls, so the Windows Forms message loop keeps running while the caller waits. It does not
  ''' stop the worker, and it skips the wait when called from the worker's own callback, which runs
  ''' before SignalCompletion.
  ''' </summary>
  Public Sub EndDownloadQuoteFiles(ByVal oResult As IAsyncResult, ByRef oDownloadResult As CDownloadQuoteFilesResult)
    Dim bResult As Boolean

    If moDownloadThread.Thread IsNot System.Threading.Thread.CurrentThread Then
      While Not bResult
        bResult = oResult.AsyncWaitHandle.WaitOne(10, False)
        System.Windows.Forms.Application.DoEvents()
      End While
    End If

    If moDownloadThread IsNot Nothing Then
      CThreadPool.RemoveThread(moDownloadThread)
      moDownloadThread = Nothing
    End If

    moDownloadResult = Nothing

    DirectCast(oResult, CNSAsyncResult).CheckForError()

    oDownloadResult = DirectCast(oResult, CDownloadQuoteFilesResult)
  End Sub

  Public Sub AbortDownloadQuoteFiles()
    If moDownloadThread IsNot Nothing Then
      moDownloadThread.StopThread()
      moDownloadThread = Nothing
    End If
    moDownloadResult = Nothing
  End Sub

  ''' <summary>
  ''' Verifies the session with a keep-alive round trip. Not being logged in, or a dropped socket,
  ''' throws at once; otherwise the reply must be a notification within 10 seconds. Any failure in
  ''' the exchange, including an unexpected reply type, marks the session disconnected and is
  ''' rethrown wrapped in a CNSException.
  ''' </summary>
  Public Sub CheckConnection(ByVal nTimeout As Integer)
    Dim oOutput As CBinaryData
    Dim oInput As CBinaryData
    Dim tspTimeout As TimeSpan = TimeSpan.FromSeconds(nTimeout)

    If Not mbConnected Then
      Throw GetException(New CNSException(enuNSError.enuNotConnected, "Distribution server not connected."))
    End If

    If Not moConnection.Connected Then
      mbConnected = False
      Throw GetException(New CNSException(enuNSError.enuInternetError, "Connection to distribution server lost."))
    End If

    oOutput = New CBinaryData
    oOutput.Type = enuDataCommand.enuKeepAlive
    ' The keep-alive carries the current local time in slot 1.
    oOutput.SetDate(1, Now)

    Try
      moConnection.QueueOutput(oOutput)
      moConnection.ReadInput(TimeSpan.FromSeconds(10), oInput)

      ' Here a notification is the expected reply, whereas GetInput discards notifications.
      If oInput.Type <> enuDataCommand.enuNotification Then
        Throw New ApplicationException(String.Format("Unexpected notification ({0}).", oInput.Type))
      End If

      mdLastUpdate = Now

    Catch ex As Exception
      mbConnected = False
      Throw New CNSException("Failed to Communicate with the Distribution Server", ex)
    End Try
  End Sub

#End Region

#Region " Connection Thread "

  ''' <summary>
  ''' Thread body for BeginConnect. Connect reads the fields saved by BeginConnect, and any error
  ''' other than a thread abort is stored on the result for EndConnect to rethrow; the callback runs
  ''' before completion is signalled.
  ''' </summary>
  Protected Sub ConnectThread()
    Dim ex As Exception

    Try
      Connect(msHost, mnPort, mnEODMode, msUser, mnTimeout, mnSrvCookie)

    Catch oThrdEx As ThreadAbortException
      'Ignore

    Catch ex
      moConnectResult.Exception = ex
    End Try

    moConnectResult.InvokeCallback()
    moConnectResult.SignalCompletion()
  End Sub

  ''' <summary>
  ''' Sends the login and waits up to mnTimeout for the reply, passing the connect thread so
  ''' GetInput can sleep on it. The user name goes out encrypted by EncryptTripleDES and the mode as
  ''' a single byte. A code in slot 20 other than enuNoError becomes an exception carrying the code
  ''' and its text; success stores the client cookie from slot 8 and is the only place that sets
  ''' mbConnected.
  ''' </summary>
  Private Sub Login()
    Dim oOutput As New CBinaryData
    Dim eErr As enuNSError
    Dim oInput As CBinaryData

    With oOutput
      .Type = enuDataCommand.enuLogin
      .SetInt(12, mnSrvCookie)
      .SetByteArray(1, EncryptTripleDES(msUser))
      .SetString(3, GetProductName)
      .SetString(4, GetEXEVersion)
      .SetString(6, GetAssemblyVersion)
      .SetByte(21, mnEODMode)
      .SetString(5, OMNIDATA_PROTOCOL_VERSION.ToString)
    End With
    moConnection.QueueOutput(oOutput)
    GetInput(moConnection, mnTimeout, moConnectThread, oInput)
    eErr = CType(oInput.GetByte(20), enuNSError)

    If eErr = enuNSError.enuNoError Then
      mnClientCookie = oInput.GetInt(8)
      Log("{0}: Successfully connected to the Distribution server ({1}).", mnEODMode, msHost)
      mdLastUpdate = Now
      mbConnected = True
    Else
      Throw GetException(New CNSException(eErr, String.Format("Logon into Distribution server (Mode={0}) failed: {1}", CInt(CByte(mnEODMode)), CNSException.ErrorCodeToString(eErr))))
    End If
  End Sub

  ''' <summary>
  ''' Queues the logout with the client cookie and clears the flag without waiting for a reply;
  ''' closing the socket is left to the caller.
  ''' </summary>
  Private Sub Logout()
    Dim oOutput As CBinaryData

    oOutput = New CBinaryData
    oOutput.Type = enuDataCommand.enuLogout
    oOutput.SetInt(1, mnClientCookie)
    moConnection.QueueOutput(oOutput)

    mbConnected = False
  End Sub

#End Region

#Region " Quote Thread "

  ''' <summary>
  ''' Thread body for BeginGetQuote: errors other than a thread abort are stored on the result, then
  ''' the callback runs and completion is signalled.
  ''' </summary>
  Protected Sub QuoteThread()
    Dim ex As Exception

    Try
      GetQuotesInternal(moQuoteResult)

    Catch oThrdEx As ThreadAbortException
      'Ignore

    Catch ex
      moQuoteResult.Exception = ex
    End Try

    moQuoteResult.InvokeCallback()
    moQuoteResult.SignalCompletion()
  End Sub

  ''' <summary>
  ''' Requests each symbol in turn and ORs the outcomes, so the result is True if any quote arrived.
  ''' With three symbols where only the second is known, abSuccess becomes False, True, False and
  ''' the result is True. Zero symbols returns False. Any other server error throws and stops the
  ''' loop, leaving later entries False.
  ''' </summary>
  Friend Function GetQuotesInternal(ByRef oQuote As CQuoteResult) As Boolean
    Dim nIndex As Integer

    For nIndex = 0 To oQuote.nNumSymbols - 1
      GetQuote(nIndex, oQuote)
      GetQuotesInternal = GetQuotesInternal Or oQuote.abSuccess(nIndex)
    Next
  End Function

  ''' <summary>
  ''' Sends one quote request, flushing it before waiting for the answer. Invalid-symbol and no-data
  ''' errors are logged and leave abSuccess False; any other error code is thrown. A normal reply
  ''' supplies open, high, low, close and volume from slots 6 to 10.
  ''' </summary>
  Private Sub GetQuote(ByVal nIndex As Integer, ByRef oQuote As CQuoteResult)
    Dim oReq As New CBinaryData
    Dim sReason As String
    Dim oInput As CBinaryData
    Dim eErr As enuNSError
    Dim nIndexColon As Integer
    Dim sError As String

    oQuote.abSuccess(nIndex) = False
    With oReq
      .Type = enuDataCommand.enuQuoteReq
      .SetString(1, oQuote.asSymbol(nIndex))
      ' The country slot is always "US"; the caller's asCountry entry is not sent.
      .SetString(2, "US")
      .SetString(3, oQuote.asExchange(nIndex))
      .SetByte(4, CType(oQuote.anType(nIndex), Byte))
      .SetDate(5, oQuote.dQuoteDate)
    End With

    moConnection.QueueOutput(oReq)
    moConnection.FlushOutput()

    GetInput(moConnection, mnTimeout, moQuoteThread, oInput)
    If oInput.Type = enuDataCommand.enuErrorResp Then
      eErr = CType(oInput.GetByte(1), enuNSError)
      sReason = oInput.GetString(2)
      If eErr = enuNSError.enuInvalidSymbol Or eErr = enuNSError.enuNoDataAvailable Then
        nIndexColon = sReason.IndexOf(":"c)
        If nIndexColon > 0 Then
          sError = sReason.Substring(0, nIndexColon)
        End If
        Log("{0}: No quote available - {1}", oQuote.asSymbol(nIndex), sReason)
        oQuote.abSuccess(nIndex) = False
      Else
        Throw GetException(New CNSException(eErr, sReason))
      End If
    Else
      With oQuote
        .afOpen(nIndex) = oInput.GetSingle(6)
        .afHigh(nIndex) = oInput.GetSingle(7)
        .afLow(nIndex) = oInput.GetSingle(8)
        .afClose(nIndex) = oInput.GetSingle(9)
        .afVolume(nIndex) = oInput.GetSingle(10)
        .abSuccess(nIndex) = True
      End With
    End If

  End Sub

#End Region

#Region " History Thread "

  ''' <summary>
  ''' Thread body for BeginGetHistory: errors other than a thread abort are stored on the result,
  ''' then the callback runs and completion is signalled.
  ''' </summary>
  Protected Sub HistoryThread()
    Dim ex As Exception

    Try
      GetHistoryInternal(moHistResult)

    Catch oThrdEx As ThreadAbortException
      'Ignore

    Catch ex
      moHistResult.Exception = ex
    End Try

    moHistResult.InvokeCallback()
    moHistResult.SignalCompletion()
  End Sub

  ''' <summary>
  ''' Sends one history request with the date range in slots 6 and 7 and waits mnTimeout for the
  ''' reply. Returns False with nNumRecs 0 for invalid-symbol or no-data errors, and throws for
  ''' other codes. On success, bReload is True when the byte in slot 5 is nonzero and nNumRecs comes
  ''' from slot 8; zero records returns False with the arrays left unset, otherwise the date and
  ''' price arrays are read from slots 9 to 14.
  ''' </summary>
  Private Function GetHistoryInternal(ByRef oHistory As CHistoryResult) As Boolean
    Dim oReq As New CBinaryData
    Dim oInput As CBinaryData
    Dim eErr As enuNSError

    With oReq
      .Type = enuDataCommand.enuHistoryReq
      .SetString(1, oHistory.sSymbol)
      .SetString(2, oHistory.sCountry)
      .SetString(3, oHistory.sExchange)
      .SetByte(4, CType(oHistory.nType, Byte))
      .SetDate(6, oHistory.dStartDate)
      .SetDate(7, oHistory.dEndDate)
    End With

    moConnection.QueueOutput(oReq)
    moConnection.FlushOutput()

    GetInput(moConnection, mnTimeout, moHistThread, oInput)
    If oInput.Type = enuDataCommand.enuErrorResp Then
      oHistory.nNumRecs = 0
      eErr = CType(oInput.GetByte(1), enuNSError)
      If eErr = enuNSError.enuInvalidSymbol Or eErr = enuNSError.enuNoDataAvailable Then
        Log("{0}: No historical data available - {1}", oHistory.sSymbol, oInput.GetString(2))
        Return False
      Else
        Throw GetException(New CNSException(eErr, oInput.GetString(2)))
      End If
    End If

    With oHistory
      .bReload = oInput.GetByte(5) <> 0
      .nNumRecs = oInput.GetShort(8)

      If .nNumRecs = 0 Then Return False

      .adDate = oInput.GetDateArray(9)
      .afOpen = oInput.GetSingleArray(10)
      .afHigh = oInput.GetSingleArray(11)
      .afLow = oInput.GetSingleArray(12)
      .afClose = oInput.GetSingleArray(13)
      .afVolume = oInput.GetSingleArray(14)
    End With

    Return True
  End Function

#End Region

#Region " Download Quote Files Thread "

  ''' <summary>
  ''' The runtime re-raises a thread abort at the end of its Catch block, so the lines after Try
  ''' never run in that case. The abort branch therefore stores a user-abort error and signals
  ''' completion itself, which releases the polling loop in EndDownloadQuoteFiles; the callback is
  ''' not invoked for an abort.
  ''' </summary>
  Protected Sub DownloadQuoteFilesThread()
    Dim ex As Exception

    Try
      DownloadQuoteFilesInternal(mnDownloadTimeout, moDownloadResult)

    Catch oThrdEx As ThreadAbortException
      moDownloadResult.Exception = New CNSException(enuNSError.enuUserAbort)
      moDownloadResult.SignalCompletion()

    Catch ex
      moDownloadResult.Exception = ex

    End Try

    moDownloadResult.InvokeCallback()
    moDownloadResult.SignalCompletion()
  End Sub

  ''' <summary>
  ''' Sends one update request, then reads the reply and receives each announced file into sPath.
  ''' oResult serves both ways: its dates and subscriptions go out in the request and are
  ''' overwritten with the server's values when at least one file is announced.
  ''' </summary>
  Public Sub DownloadQuoteFilesInternal(ByVal nTimeout As TimeSpan, ByRef oResult As CDownloadQuoteFilesResult)
    Dim oReq As New CBinaryData
    Dim aeTypes() As Byte
    Dim adMarketDates() As Date
    Dim adLastUpdateds() As Date
    Dim asNames() As String
    Dim bCompressedFile As Boolean
    Dim oInput As CBinaryData
    Dim nIndex As Integer
    Dim nNumSubscriptions As Integer
    Dim sFileName As String
    Dim sSymbolType As String

    oInput = Nothing
    sFileName = Nothing
    sSymbolType = SymbolTypeToListEx(oResult.nSymbolType)
    Log(sSymbolType + ": Start Downloading Updated Files...")

    ' Subscription names, market dates and last-updated dates are sent as three parallel arrays;
    ' with no subscriptions, ReDim to -1 gives empty arrays.
    nNumSubscriptions = oResult.colSubscriptions.Count
    ReDim asNames(nNumSubscriptions - 1)
    ReDim adMarketDates(nNumSubscriptions - 1)
    ReDim adLastUpdateds(nNumSubscriptions - 1)

    For nIndex = 0 To oResult.colSubscriptions.Count - 1
      asNames(nIndex) = oResult.colSubscriptions(nIndex).Name
      adMarketDates(nIndex) = oResult.colSubscriptions(nIndex).MarketDate
      adLastUpdateds(nIndex) = oResult.colSubscriptions(nIndex).LastUpdated
    Next

    With oReq
      ' bData selects a data update, otherwise a subscriptions update; the rest of the request is
      ' identical.
      .Type = IIf(oResult.bData, enuDataCommand.enuDataUpdate, enuDataCommand.enuSubscriptionsUpdate)
      .SetString(0, oResult.sCountry)
      .SetByte(1, CType(oResult.nSymbolType, Byte))
      .SetDate(2, oResult.dQuotesCompleteDate)
      .SetDate(3, oResult.dQuotesLastUpdated)
      .SetDate(13, oResult.dFundamentalsDate)
      .SetDate(14, oResult.dFundamentalsLastUpdated)
      .SetShort(20, CShort(nNumSubscriptions))
      ' The Integer count is used as a Boolean, so any nonzero count sends the arrays, while zero
      ' sends only the count in slot 20.
      If nNumSubscriptions Then
        .SetStringArray(21, asNames)
        .SetDateArray(22, adMarketDates)
        .SetDateArray(23, adLastUpdateds)
      End If
      .SetDate(17, oResult.dDataCDDate)
      .SetString(15, oResult.sDBVersion)
      .SetString(16, oResult.sOSVersion)

      ' File requests go out as a count in slot 4 and, when positive, as parallel arrays of dates,
      ' names, reasons and types. The types are copied into a Byte array because SetByteArray
      ' takes bytes. The count must not exceed the length of any of these arrays.
      .SetShort(4, CShort(oResult.nNumFilesRequest))
      If oResult.nNumFilesRequest > 0 Then
        .SetDateArray(5, oResult.adDateRecorded)
        .SetStringArray(6, oResult.asFileNamesRequest)
        .SetStringArray(9, oResult.asReasonsRequest)

        ReDim aeTypes(oResult.nNumFilesRequest - 1)
        For nIndex = 0 To oResult.nNumFilesRequest - 1
          aeTypes(nIndex) = oResult.anFileTypesRequest(nIndex)
        Next
        .SetByteArray(8, aeTypes)
      End If
    End With
    moConnection.QueueOutput(oReq)
    moConnection.FlushOutput()

    GetInput(moConnection, nTimeout, moDownloadThread, oInput)
    ' An error reply stops the download with its code and text before any file is received.
    If oInput.Type = enuDataCommand.enuErrorResp Then
      Throw GetException(New CNSException(CType(oInput.GetByte(1), enuNSError), oInput.GetString(2)))
    End If

    oResult.nNumFiles = oInput.GetInt(10)
    ' When no files are announced, it returns early, so the dates and subscriptions in oResult
    ' keep the values that were sent.
    If oResult.nNumFiles = 0 Then
      Log("No Updated Files to Download.")
      Exit Sub
    End If

    Log("Downloading {0} Updated Files...", oResult.nNumFiles)

    oResult.dQuotesCompleteDate = oInput.GetDate(2)
    oResult.dQuotesLastUpdated = oInput.GetDate(3)

    ' Fundamentals dates are optional in the reply. A missing slot 13 gives the fixed default, and
    ' a missing slot 14 copies the fundamentals date, so with only slot 13 present both fields get
    ' its value.
    If oInput.FindDate(13) Then
      oResult.dFundamentalsDate = oInput.GetDate(13)
    Else
      oResult.dFundamentalsDate = #1/1/1900#
    End If

    If oInput.FindDate(14) Then
      oResult.dFundamentalsLastUpdated = oInput.GetDate(14)
    Else
      oResult.dFundamentalsLastUpdated = oResult.dFundamentalsDate
    End If

    ' oResult holds the same collection object the caller passed in, so clearing and refilling it
    ' here replaces the caller's subscriptions with the server's list.
    oResult.colSubscriptions.Clear()
    nNumSubscriptions = oInput.GetShort(20)
    If nNumSubscriptions Then
      asNames = oInput.GetStringArray(21)
      adMarketDates = oInput.GetDateArray(22)
      adLastUpdateds = oInput.GetDateArray(23)
      For nIndex = 0 To nNumSubscriptions - 1
        oResult.colSubscriptions.Add(New CSubscription(asNames(nIndex), adMarketDates(nIndex), adLastUpdateds(nIndex)))
      Next
    End If

    ' The announced total and the running count feed TransferProgress; the files then arrive one
    ' after another on the same connection, each named by the server.
    mlTotalBytes = oInput.GetInt(11)
    mlTotalBytesReceived = 0
    For nIndex = 0 To oResult.nNumFiles - 1

      Log("Downloading file {0}...", nIndex + 1)

      ' ReceiveFile returns the stored name and whether the file is compressed; by then
      ' mlNumBytesReceived holds the last progress count for this file.
      moConnection.ReceiveFile(oResult.sPath, nTimeout, sFileName, bCompressedFile)

      Log("File {0} ({1} bytes) successfully downloaded.", sFileName, mlNumBytesReceived)
      mlTotalBytesReceived += mlNumBytesReceived

      ' Compressed files are extracted into sPath and the archive is deleted; the archive path
      ' comes from GetPathInFolder, which throws when the received name points outside sPath.
      If bCompressedFile Then
        Log("Unzipping file {0}...", sFileName)
        Dim sZipFile As String = GetPathInFolder(oResult.sPath, sFileName)
        CZip.UnZip(sZipFile, oResult.sPath)
        IO.File.Delete(sZipFile)
        Log("File {0} successfully unzipped.", sFileName)
      End If
    Next

    Log(sSymbolType + ": Successfully Downloaded {0} Updated Files.", oResult.nNumFiles)

  End Sub

#End Region

#Region " Common Functions "

  ''' <summary>
  ''' Waits for the next reply that is not a notification, discarding notifications that arrive
  ''' first. While nothing is pending, it checks the socket, polls with AcceptInput, pumps Windows
  ''' messages and, when a CThread is given, sleeps on it. The timeout counts from the start of the
  ''' call and is not reset by discarded notifications: with 30 seconds and a notification at second
  ''' 20, only 10 more seconds remain.
  ''' </summary>
  Private Sub GetInput(ByVal oConn As CConnection, ByVal nTimeout As TimeSpan, ByVal oThread As CThread, ByRef oInput As CBinaryData)
    Dim dStartTime As Date = Now

    oInput = Nothing
    Do
      Do While Not oConn.HasPendingCommData
        If Not oConn.Connected Then
          Throw GetException(New CNSException(enuNSError.enuServerDisconnect, "Disconnected from Distribution server."))
        End If
        ' Throws once the elapsed time since the call began exceeds nTimeout.
        If nTimeout < DateTime.Now.Subtract(dStartTime) Then
          Throw GetException(New CNSException(enuNSError.enuTimeout, "Timeout:  No data received from the Distribution server."))
        End If
        oConn.AcceptInput(1000)
        System.Windows.Forms.Application.DoEvents()
        If Not oThread Is Nothing Then
          oThread.Sleep(1)
        End If
      Loop

      oConn.GetInput(oInput, True)
    Loop While oInput.Type = enuDataCommand.enuNotification
  End Sub

  ''' <summary>
  ''' Builds the path of a received file inside sFolder. Both paths are normalised with GetFullPath,
  ''' and the name is rejected when the result does not start with the folder path
  ''' (case-insensitive) or adds nothing to it. For example, "..\x.zip" or an empty name throws,
  ''' while "a.zip" yields sFolder\a.zip.
  ''' </summary>
  Private Function GetPathInFolder(ByVal sFolder As String, ByVal sFileName As String) As String
    Dim sBase As String = IO.Path.GetFullPath(sFolder & "\")
    Dim sFull As String = IO.Path.GetFullPath(sFolder & "\" & sFileName)

    If sFull.Length <= sBase.Length OrElse Not sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase) Then
      Throw GetException(New CNSException(enuNSError.enuInternetError, String.Format("Invalid file name received ({0}).", sFileName)))
    End If
    Return sFolder & "\" & sFileName
  End Function

  ''' <summary>
  ''' Prefixes the message with the host and a colon and swaps the type: a CNSException comes back
  ''' as a plain Exception wrapping it, and anything else as a CNSException wrapping it. Every
  ''' caller in this class passes a CNSException, so they throw plain Exceptions whose inner
  ''' exception is the CNSException.
  ''' </summary>
  Private Function GetException(ByVal e As Exception) As Exception
    If TypeOf e Is CNSException Then
      Return New Exception(msHost & ": " & e.Message, e)
    Else
      Return New CNSException(msHost & ": " & e.Message, e)
    End If
  End Function

  ''' <summary>
  ''' Records the current file's byte count and reports overall progress. With 1000 total bytes, 400
  ''' received in earlier files and 150 so far in this one, TransferProgress gets 1000 and 550.
  ''' </summary>
  Private Sub moConnection_FileReceiveProgress(ByVal oSender As Object, ByVal lTotalBytes As Long, ByVal lNumBytesTransfered As Long) Handles moConnection.FileReceiveProgress
    mlNumBytesReceived = lNumBytesTransfered
    RaiseEvent TransferProgress(Me, mlTotalBytes, mlTotalBytesReceived + lNumBytesTransfered)
  End Sub

#End Region

#Region " CConnectResult Class "

  ''' <summary>
  ''' Carries only the state and callback in practice; EndConnect reports success by returning
  ''' without throwing.
  ''' </summary>
  Friend Class CConnectResult
    Inherits CNSAsyncResult

    Public bSuccess As Boolean

    Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback)
      MyBase.New(oState, oCallback)

    End Sub
  End Class

#End Region

#Region " CHistoryResult Class "

  ''' <summary>
  ''' The constructor fields describe the request; bReload, nNumRecs and the six arrays are filled
  ''' by GetHistoryInternal, the arrays only when nNumRecs is above zero.
  ''' </summary>
  Friend Class CHistoryResult
    Inherits CNSAsyncResult

    Public sSymbol As String
    Public sCountry As String
    Public sExchange As String
    Public nType As enuSymbolType
    Public dStartDate As Date
    Public dEndDate As Date
    Public bReload As Boolean
    Public nNumRecs As Short
    Public adDate() As Date
    Public afOpen() As Single
    Public afHigh() As Single
    Public afLow() As Single
    Public afClose() As Single
    Public afVolume() As Single

    Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date)
      MyBase.New(oState, oCallback)

      Me.sSymbol = sSymbol
      Me.sCountry = sCountry
      Me.sExchange = sExchange
      Me.nType = nType
      Me.dStartDate = dStartDate
      Me.dEndDate = dEndDate
    End Sub
  End Class

#End Region

#Region " CQuoteResult Class "
  ''' <summary>
  ''' The input arrays are kept by reference and indexed in parallel up to nNumSymbols - 1; the
  ''' constructor sizes the output arrays to nNumSymbols, so zero symbols yields empty arrays.
  ''' </summary>
  Friend Class CQuoteResult
    Inherits CNSAsyncResult

    Public dQuoteDate As Date
    Public nNumSymbols As Integer
    Public asSymbol() As String
    Public asCountry() As String
    Public asExchange() As String
    Public anType() As enuSymbolType
    Public afOpen() As Single
    Public afHigh() As Single
    Public afLow() As Single
    Public afClose() As Single
    Public afVolume() As Single
    Public abSuccess() As Boolean

    Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback, ByVal dQuoteDate As Date, ByVal nNumSymbols As Integer, ByVal asSymbol() As String, ByVal asCountry() As String, ByVal asExchange() As String, ByVal anType() As enuSymbolType)
      MyBase.New(oState, oCallback)

      Me.dQuoteDate = dQuoteDate
      Me.nNumSymbols = nNumSymbols
      Me.asSymbol = asSymbol
      Me.asCountry = asCountry
      Me.asExchange = asExchange
      Me.anType = anType

      ReDim abSuccess(nNumSymbols - 1)
      ReDim afOpen(nNumSymbols - 1)
      ReDim afHigh(nNumSymbols - 1)
      ReDim afLow(nNumSymbols - 1)
      ReDim afClose(nNumSymbols - 1)
      ReDim afVolume(nNumSymbols - 1)
    End Sub

  End Class
#End Region

#Region " CDownloadQuoteFilesResult Class "

  ''' <summary>
  ''' The date fields and colSubscriptions are request inputs that are replaced by the server's
  ''' values when files are announced; nNumFiles is set from every reply that is not an error.
  ''' </summary>
  Friend Class CDownloadQuoteFilesResult
    Inherits CNSAsyncResult

    Public sCountry As String
    Public nSymbolType As enuSymbolType
    Public bData As Boolean
    Public dQuotesCompleteDate As Date
    Public dQuotesLastUpdated As Date
    Public dFundamentalsDate As Date
    Public dFundamentalsLastUpdated As Date
    Public colSubscriptions As CSubscriptionCollection
    Public nNumFilesRequest As Integer
    Public adDateRecorded() As Date
    Public asFileNamesRequest() As String
    Public anFileTypesRequest() As modNSDataStorage.enuFileType
    Public asReasonsRequest() As String
    Public lFileSize As Long
    Public lBytesTransfered As Long
    Public sPath As String
    Public sDBVersion As String
    Public sOSVersion As String
    Public dDataCDDate As Date

    Public nNumFiles As Integer
    Public asFileName() As String

    Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback, ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean, ByVal dLastCompletedDate As Date, ByVal dLastUpdatedDate As Date, ByVal dFundamentalsDate As Date, ByVal dFundamentalsLastUpdated As Date, ByVal colSubscriptions As CSubscriptionCollection, ByVal nNumFilesRequest As Integer, ByVal adDateRecorded() As Date, ByVal asFileNamesRequest() As String, ByVal anFileTypesRequest() As modNSDataStorage.enuFileType, ByVal asReasonRequest() As String, ByVal sPath As String, ByVal sDBVersion As String, ByVal sOSVersion As String, ByVal dDataCDDate As Date)
      MyBase.New(oState, oCallback)

      Me.sCountry = sCountry
      Me.nSymbolType = nSymbolType
      Me.bData = bData
      Me.dQuotesCompleteDate = dLastCompletedDate
      Me.dQuotesLastUpdated = dLastUpdatedDate
      Me.dFundamentalsDate = dFundamentalsDate
      Me.dFundamentalsLastUpdated = dFundamentalsLastUpdated

      Me.colSubscriptions = colSubscriptions
      Me.nNumFilesRequest = nNumFilesRequest
      Me.adDateRecorded = adDateRecorded
      Me.asFileNamesRequest = asFileNamesRequest
      Me.anFileTypesRequest = anFileTypesRequest
      Me.asReasonsRequest = asReasonRequest

      Me.sPath = sPath
      Me.sDBVersion = sDBVersion
      Me.sOSVersion = sOSVersion
      Me.dDataCDDate = dDataCDDate
    End Sub

  End Class

#End Region

End Class
