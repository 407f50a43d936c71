' Downloads end-of-day price history and quotes for COM clients by logging in to a gateway server
' and then to the distribution server that the gateway names. Initialize stores the credentials, a
' timeout in seconds and the retry counts, and every public operation refuses to run until it has
' been called. ConnectEx and the data methods reconnect on demand, reset a shared status (pending,
' canceled, message, result), and wait on asynchronous requests through WaitResult, which polls
' for cancel and timeout. Each call takes one timeout budget that all its retries share.
' GenerateRunTimeErrors decides whether failures are thrown to the caller or end in a False
' return.
Option Strict On
Option Explicit On
Imports System.Threading
Imports System.Runtime.InteropServices
Imports ObroVia
Imports BradaTia

''' <summary>
''' ComClass exposes the class to COM; the three GUIDs are its class, interface and event
''' identities, so changing any of them breaks existing COM registrations.
''' </summary>
<ComClass("62FD84AF-7B8F-4A8E-9DBC-16537641DADE", "6EC4146E-F502-457D-BCC0-2E74332DF357", "59A8E7B9-9679-474F-A8EE-352E16E25C77")> _
Public Class CEODNSData
    Implements ObroVia.IOTDownload
    Implements ObroVia.IOTProcessV2

    ''' <summary>
    ''' Only exceptions for which FilterNativeException returns True are caught; the filter runs
    ''' before unwinding, which is why Marshal.GetExceptionPointers can still supply native detail
    ''' into sNativeInfo. A getter that lands in the Catch ends without Return and yields False.
    ''' </summary>
    Public ReadOnly Property Connected() As Boolean Implements ObroVia.IOTDownload.Connected
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' mbConnected becomes True only in ConnectEx after both the gateway and the
                ' distribution logins succeed, and Disconnect clears it.
                Return mbConnected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property VendorName() As String Implements ObroVia.IOTDownload.VendorName
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return "OmniData"
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Constant True reported to callers of the download interface.
    ''' </summary>
    Public ReadOnly Property QuotesSeperate() As Boolean Implements ObroVia.IOTDownload.QuotesSeperate
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return True
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Stores settings only and opens no connection. nTimeout is read as seconds. For example, 30
    ''' becomes a 30-second budget that is copied afresh for each later call. A retry count of zero
    ''' or less is raised to 1 so that every retry loop runs at least once.
    ''' </summary>
    Public Sub Initialize(ByVal sUser As String, ByVal sPassword As String, ByVal nTimeout As Short, ByVal nRetries As Short, ByVal nLoginRetries As Short) Implements ObroVia.IOTDownload.Initialize
        Dim sNativeInfo As String = String.Empty
        Try
            msUser = sUser
            msPassword = sPassword
            ' A negative value gives a negative TimeSpan, which makes the first budget check in
            ' ConnectInternal fail at once with a timeout error.
            mnTimeout = TimeSpan.FromSeconds(nTimeout)
            mnNumRetries = nRetries
            If mnNumRetries <= 0 Then
                mnNumRetries = 1
            End If
            mnNumLoginRetries = nLoginRetries
            If mnNumLoginRetries <= 0 Then
                mnNumLoginRetries = 1
            End If
            moProcessResult = False
            mbCanceled = False
            msStatusMessage = ""
            ' GetHistory, GetQuote, GetHistoryEx and ConnectEx all check this flag first and throw
            ' a not-initialized CNSException while it is False.
            mbInitialized = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Passes False for bDisplayError, which ConnectEx forwards to CheckException. A filtered
    ''' exception caught here leaves the result False.
    ''' </summary>
    Public Function Connect() As Boolean Implements ObroVia.IOTDownload.Connect
        Dim sNativeInfo As String = String.Empty
        Try
            Connect = ConnectEx(False)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns at once when not connected, so neither connection object is touched. Because
    ''' ConnectEx calls this first, any reconnect starts from a closed state.
    ''' </summary>
    Public Sub Disconnect() Implements ObroVia.IOTDownload.Disconnect
        If Not mbConnected Then Exit Sub
        Try
            ' The nested Try/Finally closes the gateway connection even if closing the
            ' distribution connection throws, and the outer Catch still clears mbConnected in that
            ' case.
            Try
                moDistrConn.Disconnect()
            Finally
                moGateConn.Disconnect()
            End Try
            mbConnected = False
            mbCanceled = False
            msStatusMessage = ""
        Catch ex As Exception
            SetStatusMsg(ex.Message)
            mbConnected = False
            CheckException(ex, True, mbGenerateRunTimeErrors, TL("OmniData Disconnect Error"))
        End Try
    End Sub

    ''' <summary>
    ''' Copies mnTimeout once and passes the copy ByRef down to WaitResult, so all retries share one
    ''' budget. For example, with 30 s, a first attempt that fails after 12 s leaves 18 s for the
    ''' second. Falls through to False when every attempt returns False.
    ''' </summary>
    Public Function GetHistory(ByVal sSymbol As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Short, ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single) As Boolean Implements ObroVia.IOTDownload.GetHistory
        Dim sVendorSym As String
        Dim i As Integer
        Dim nTimeout As TimeSpan = mnTimeout
        If Not mbInitialized Then Throw New CNSException(enuNSError.enuNotInitialized)
        ' Probes a live connection. If the probe fails, CheckConnection disconnects and clears
        ' mbConnected, so the next step reconnects with error display on.
        CheckConnection(10)
        If Not mbConnected Then
            If Not ConnectEx(True) Then Return False
        End If
        Try
            ' Marks the call pending and clears cancel, message and result. This means a Cancel
            ' issued before the call has no effect. The Finally below clears the pending flag on
            ' every exit path.
            ResetProcessStatus()
            sVendorSym = VendorSymbol(sSymbol, sExchange, nType)

            ' GetHistoryInternal returns False for ordinary failures when runtime errors are off,
            ' and that drives the next pass. A user abort or an enabled runtime error is rethrown
            ' into the Catch instead and ends the loop.
            For i = 0 To mnNumRetries - 1
                If GetHistoryInternal(sVendorSym, "US", sExchange, nType, dStartDate, dEndDate, nNumRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt, nTimeout) Then
                    moProcessResult = True
                    Return True
                End If
            Next i

        Catch ex As Exception
            LogException(ex, True)
            SetStatusMsg(ex.Message)
            moProcessResult = False
            ' Drops both connections after any escaped error, so the next request goes through
            ' ConnectEx again.
            Disconnect()
            CheckException(ex, True, mbGenerateRunTimeErrors, TL("OmniData History Error"))
        Finally
            mbProcessPending = False
        End Try
    End Function

    ''' <summary>
    ''' Translates the first nNumSymbols entries into vendor symbols and sends them with the
    ''' caller's exchange and type arrays. On success the output arrays are replaced by the result's
    ''' arrays, and afOpenInt is replaced by a zero-filled array.
    ''' </summary>
    Public Function GetQuote(ByVal nNumSymbols As Short, ByRef asSymbols() As String, ByRef asExchange() As String, ByRef anSymbolType() As ObroVia.enuSymbolType, ByVal dQuoteDate As Date, ByRef abSuccess() As Boolean, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single) As Boolean Implements ObroVia.IOTDownload.GetQuote
        Dim i As Integer
        Dim asVendorSym() As String
        Dim nTimeout As TimeSpan = mnTimeout
        If Not mbInitialized Then Throw New CNSException(enuNSError.enuNotInitialized)
        CheckConnection(10)
        If Not mbConnected Then
            If Not ConnectEx(True) Then Return False
        End If
        Try
            ResetProcessStatus()
            ' Sized to the whole input array, but only the first nNumSymbols slots are filled; the
            ' rest stay Nothing. An nNumSymbols larger than an input array throws inside the Try
            ' and follows the error path.
            ReDim asVendorSym(asSymbols.Length - 1)
            For i = 0 To nNumSymbols - 1
                asVendorSym(i) = _
                    VendorSymbol(CType(asSymbols.GetValue(i), String), CType(asExchange.GetValue(i), String), _
                    CType(anSymbolType.GetValue(i), enuSymbolType))
            Next i

            For i = 0 To mnNumRetries - 1
                If GetQuoteInternal(nNumSymbols, asVendorSym, asExchange, anSymbolType, dQuoteDate, abSuccess, afOpen, _
                        afHigh, afLow, afClose, afVolume, afOpenInt, nTimeout) Then
                    moProcessResult = True
                    Return True
                End If
            Next i

        Catch ex As Exception
            LogException(ex, True)
            SetStatusMsg(ex.Message)
            moProcessResult = False
            Disconnect()
            CheckException(ex, True, mbGenerateRunTimeErrors, TL("OmniData Quote Error"))
        Finally
            mbProcessPending = False
        End Try
    End Function

    ''' <summary>
    ''' Delegates with the country fixed to "US". GetHistory and GetQuote translate through this,
    ''' while GetHistoryEx sends its symbol unchanged.
    ''' </summary>
    Public Function VendorSymbol(ByVal sSymbol As String, ByVal sExchange As String, ByVal nSymbolType As ObroVia.enuSymbolType) As String Implements ObroVia.IOTDownload.VendorSymbol
        Dim sNativeInfo As String = String.Empty
        Try
            VendorSymbol = modGeneral.VendorSymbol(sSymbol, "US", sExchange, nSymbolType)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' A synchronous history fetch with its own trial count that is outside the download interface.
    ''' The loop runs nNumTrials + 1 times, so 2 gives three attempts, and a negative value gives
    ''' none and a False result. A False answer from the distribution connection ends the call at
    ''' once with nNumRecs = 0 and no retry. Only exceptions lead to another attempt.
    ''' </summary>
    Public Function GetHistoryEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal nNumTrials As Integer, ByRef nNumRecs As Integer, ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single, ByRef bReload As Boolean) As Boolean
        If Not mbInitialized Then Throw New CNSException(enuNSError.enuNotInitialized, "OmniData Download Component Not Initialized")
        CheckConnection(10)
        Dim i As Integer, oHistResults As CDistributionConn.CHistoryResult

        For i = 0 To nNumTrials
            ' This check sits inside the loop, so an attempt that failed and disconnected in the
            ' Catch is followed by a fresh login before the next try.
            If Not mbConnected Then
                If Not ConnectEx(True) Then Return False
            End If
            Try
                ResetProcessStatus()
                If Not moDistrConn.GetHistory(sSymbol, sCountry, sExchange, nType, dStartDate, dEndDate, oHistResults) Then
                    nNumRecs = 0
                    Return False
                End If
                With oHistResults
                    nNumRecs = .nNumRecs
                    adDate = .adDate
                    afOpen = .afOpen
                    afHigh = .afHigh
                    afLow = .afLow
                    afClose = .afClose
                    afVolume = .afVolume
                    ' bReload reports the result's reload flag to the caller. The status message
                    ' carries it as well, in the form "RELOAD:" followed by the symbol.
                    bReload = .bReload
                    If .bReload Then
                        SetStatusMsg("RELOAD:" & sSymbol)
                    Else
                        SetStatusMsg("") ' finished
                    End If
                End With

                ' Open interest is not taken from the result. The array holds nNumRecs zeros, and
                ' a count of 0 gives ReDim with upper bound -1, which is an empty array.
                ReDim afOpenInt(nNumRecs - 1)

                Return True
            Catch ex As Exception
                LogException(ex, False)
                Disconnect()
                ' Only the final attempt reports the error through the status and CheckException;
                ' earlier failures are just logged.
                If i = nNumTrials Then
                    ' all tries exhausted
                    SetStatusMsg(ex.Message)
                    CheckException _
                        (ex _
                        , True _
                        , mbGenerateRunTimeErrors _
                        , TL("OmniData History Error") _
                        )
                    Return False
                End If
                ' else exception will cause a retry
            Finally
                ' Runs on every pass, including the Return paths, so the pending flag never
                ' outlives the call.
                mbProcessPending = False
            End Try
        Next i
    End Function

    ''' <summary>
    ''' Holds a Boolean in an Object. It is True after a successful connect or fetch and False after
    ''' ResetProcessStatus or a failure. It is Nothing before Initialize runs.
    ''' </summary>
    Public ReadOnly Property ProcessResult() As Object
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return moProcessResult
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property StatusMessage() As String Implements ObroVia.IOTDownload.StatusMessage
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return msStatusMessage
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Always reports 100, because no progress is tracked.
    ''' </summary>
    Public ReadOnly Property PercentDone() As Short Implements ObroVia.IOTDownload.PercentDone
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return 100
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Within this class only WaitResult reads the flag. WaitResult then throws a user-abort
    ''' CNSException, which CheckAbortException always rethrows, so the retry loops stop. Cancel can
    ''' run during a wait because WaitResult pumps messages with DoEvents.
    ''' </summary>
    Public Sub Cancel() Implements ObroVia.IOTProcessV2.Cancel
        Dim sNativeInfo As String = String.Empty
        Try
            mbCanceled = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' True from ResetProcessStatus until the Finally of the operation that set it.
    ''' </summary>
    Public Function ProcessIsPending() As Boolean Implements ObroVia.IOTProcessV2.ProcessIsPending
        Dim sNativeInfo As String = String.Empty
        Try
            Return mbProcessPending
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public ReadOnly Property GatewayAddress() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return moGateConn.Host
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property DistributionAddress() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return moDistrConn.Host
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing until the first gateway EndConnect fills it. It is replaced on every login
    ''' attempt.
    ''' </summary>
    Friend ReadOnly Property LoginResult() As CGatewayConn.CLoginResult
        Get
            Return moLoginResult
        End Get
    End Property

    ''' <summary>
    ''' When True, ConnectEx throws instead of showing a message box for an empty user id,
    ''' CheckAbortException rethrows every request error so retries stop, and the value is passed to
    ''' each CheckException call.
    ''' </summary>
    Public Property GenerateRunTimeErrors() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mbGenerateRunTimeErrors
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            mbGenerateRunTimeErrors = Value
        End Set
    End Property

    ''' <summary>
    ''' Always disconnects first and then tries the login up to mnNumLoginRetries times, all against
    ''' one timeout budget. On success it shows any administrator message from the gateway and sets
    ''' mbConnected and the result to True. It returns False when every attempt fails.
    ''' </summary>
    Public Function ConnectEx(ByVal bDisplayError As Boolean) As Boolean
        Dim i As Integer
        Dim bDisplayMsg As Boolean
        Dim nFrequency As modCommGlobal.enuMessageFrequency
        Dim nTimeout As TimeSpan = mnTimeout
        If Not mbInitialized Then Throw New CNSException(enuNSError.enuNotInitialized)
        Disconnect()
        ' An id that is empty or only whitespace stops the login before any network call. The stop
        ' is a thrown CException when runtime errors are on; otherwise it is a message box and a
        ' False result.
        If msUser.Trim.Length = 0 Then
            Dim sErrMsg As String = TL("User Id not set. Please set the User Id properly and try again.")
            If mbGenerateRunTimeErrors = True Then
                Throw New CException(sErrMsg)
            End If
            Call MsgBox(sErrMsg, MsgBoxStyle.Exclamation, "OmniData Settings Error")
            Return False
        End If
        '---------------------------------------------------------------------
        'WARNING: Do not call Initialize() or Uninitialize() here
        'WARNING: Do not call Initialize() or Uninitialize() here
        'WARNING: Do not call Initialize() or Uninitialize() here
        '---------------------------------------------------------------------
        InitializeGlobals(False, False) 'initializes GlobalVariables 
        ResetProcessStatus()
        Try
            For i = 0 To mnNumLoginRetries - 1
                ' bDisplayMsg and the global title and text are filled by ConnectInternal, which
                ' is why they can be read right after it returns True.
                If ConnectInternal(nTimeout, bDisplayError, bDisplayMsg, nFrequency) Then
                    If bDisplayMsg Then
                        Dim Admin As New frmAdminMessage()
                        Admin.DisplayMessage(gsAdminMessageTitle, gsAdminMessageText)
                        Admin.Dispose()
                    End If

                    mbConnected = True
                    moProcessResult = True
                    Return True
                End If
            Next i

        Catch ex As Exception
            LogException(ex, True)
            SetStatusMsg(ex.Message)
            mbConnected = False
            moProcessResult = False
            CheckException(ex, bDisplayError, mbGenerateRunTimeErrors, TL("OmniData Connect Error"))
        Finally
            mbProcessPending = False
        End Try
    End Function

    ''' <summary>
    ''' Connects in two phases: the gateway first, then the distribution server at index 0 of the
    ''' login result's server, port and cookie arrays. Each phase checks the remaining budget first
    ''' and cleans up on failure. A failed gateway login aborts that connect and closes the gateway.
    ''' A failed distribution login aborts it and also closes the gateway, so no half-open
    ''' connection remains.
    ''' </summary>
    Private Function ConnectInternal(ByRef nTimeout As TimeSpan, ByVal bDisplayError As Boolean, ByRef bDisplayMsg As Boolean, ByRef nFrequency As modCommGlobal.enuMessageFrequency) As Boolean
        Dim oResult As IAsyncResult
        Try
            ' The budget shrinks across login retries. For example, with 20 s, an attempt that
            ' waits past 20 s leaves a negative remainder, and the next attempt throws a timeout
            ' here without contacting the server.
            If nTimeout.CompareTo(TimeSpan.FromSeconds(0)) < 0 Then Throw New CNSException(enuNSError.enuTimeout)
            oResult = moGateConn.BeginConnect(modCommDataFeed.enuEODDataMode.enuSymbol, msUser, msPassword, Nothing, Me)
            WaitResult(oResult, nTimeout)
            moGateConn.EndConnect(oResult, moLoginResult)

            bDisplayMsg = moLoginResult.MustDisplayMsg()
            nFrequency = moLoginResult.nMessageFrequency
            ''if the message must be displayed then set the message title & text global variables so they can be retrieved by calling module
            If bDisplayMsg = True Then
                gsAdminMessageTitle = moLoginResult.sAdminMsgTitle
                gsAdminMessageText = moLoginResult.sAdminMsgText
                gnAdminMessageId = moLoginResult.nMessageId
                ' The message is marked as displayed here, during login, before ConnectEx actually
                ' shows it.
                moLoginResult.SetMessageDisplayed()
            End If
            SetStatusMsg("Login to the gateway server succeeded.")
        Catch ex As Exception
            LogException(ex, True)
            moGateConn.AbortConnect()
            moGateConn.Disconnect()
            SetStatusMsg(ex.Message)
            CheckException _
                     (ex _
                    , bDisplayError _
                    , mbGenerateRunTimeErrors _
                    , TL("OmniData Connect Error") _
                    )
            Return False
        End Try

        Try
            If nTimeout.CompareTo(TimeSpan.FromSeconds(0)) < 0 Then Throw New CNSException(enuNSError.enuTimeout)

            ' Uses the login result just obtained, so this phase depends on the gateway phase
            ' having filled moLoginResult.
            oResult = moDistrConn.BeginConnect(moLoginResult.asDistrServers(0), moLoginResult.anDistrPorts(0), modCommDataFeed.enuEODDataMode.enuSymbol, msUser, moLoginResult.anDistrCookies(0), Nothing, Me)
            WaitResult(oResult, nTimeout)
            moDistrConn.EndConnect(oResult)
            SetStatusMsg("Login to the distribution server succeeded.")
        Catch ex As Exception
            LogException(ex, True)
            moDistrConn.AbortConnect()
            moGateConn.Disconnect()
            SetStatusMsg(ex.Message)
            CheckException _
                     (ex _
                    , bDisplayError _
                    , mbGenerateRunTimeErrors _
                    , TL("OmniData Connect Error") _
                    )
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sends an asynchronous history request with the country fixed to "US" and waits through
    ''' WaitResult, which takes elapsed time off the caller's nTimeout. The output arrays are
    ''' replaced by references to the result's arrays. On failure it aborts the request and lets
    ''' CheckAbortException decide whether to throw or to return False for a retry.
    ''' </summary>
    Public Function GetHistoryInternal(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, ByRef nNumRecs As Short, ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single, ByRef nTimeout As TimeSpan) As Boolean
        Dim oResult As IAsyncResult
        Dim oHistoryResult As CDistributionConn.CHistoryResult
        Dim sNativeInfo As String = String.Empty

        Try
            Try
                oResult = moDistrConn.BeginGetHistory(sSymbol, "US", sExchange, nType, dStartDate, dEndDate, Nothing, Me)
                WaitResult(oResult, nTimeout)

                moDistrConn.EndGetHistory(oResult, oHistoryResult)
                With oHistoryResult
                    nNumRecs = .nNumRecs
                    adDate = .adDate
                    afOpen = .afOpen
                    afHigh = .afHigh
                    afLow = .afLow
                    afClose = .afClose
                    afVolume = .afVolume

                    If .bReload Then
                        SetStatusMsg("RELOAD:" & sSymbol)
                    Else
                        SetStatusMsg("") ' finished
                    End If
                End With

                ' nNumRecs is a Short, so it is widened before subtracting. For example, 250
                ' records give zero-filled indexes 0 to 249.
                ReDim afOpenInt(CInt(nNumRecs) - 1)

                Return True
            Catch ex As Exception
                moDistrConn.AbortGetHistory()
                SetStatusMsg(ex.Message)
                CheckAbortException(ex)
                Return False
            End Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The quote counterpart of GetHistoryInternal. It uses the same wait, abort and rethrow rules,
    ''' and afOpenInt becomes nNumSymbols zeros.
    ''' </summary>
    Public Function GetQuoteInternal(ByVal nNumSymbols As Short, ByRef asSymbols() As String, ByRef asExchange() As String, _
            ByRef anSymbolType() As ObroVia.enuSymbolType, ByVal dQuoteDate As Date, ByRef abSuccess() As Boolean, ByRef afOpen() As Single, _
            ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single, _
            ByRef nTimeout As TimeSpan) As Boolean
        Dim oResult As IAsyncResult
        Dim oQuoteResult As CDistributionConn.CQuoteResult
        Dim sNativeInfo As String = String.Empty

        Try
            Try
                oResult = moDistrConn.BeginGetQuote(asSymbols, Nothing, asExchange, anSymbolType, nNumSymbols, dQuoteDate, Nothing, Me)
                WaitResult(oResult, nTimeout)
                moDistrConn.EndGetQuote(oResult, oQuoteResult)
                With oQuoteResult
                    abSuccess = .abSuccess
                    afOpen = .afOpen
                    afHigh = .afHigh
                    afLow = .afLow
                    afClose = .afClose
                    afVolume = .afVolume
                End With

                ReDim afOpenInt(nNumSymbols - 1)

                Return True
            Catch ex As Exception
                moDistrConn.AbortGetQuote()
                SetStatusMsg(ex.Message)
                CheckAbortException(ex)
                Return False
            End Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Fetches quotes synchronously through GetQuotesInternal with a result object built here, so
    ''' WaitResult, and with it the Cancel check, is not used. It leaves the pending flag and the
    ''' process result untouched. A False from the connection returns False without setting a status
    ''' message.
    ''' </summary>
    Public Function GetQuoteDirect(ByVal nNumSymbols As Short, ByRef asSymbols() As String, ByRef asExchange() As String, ByRef anSymbolType() As ObroVia.enuSymbolType, ByVal dQuoteDate As Date, ByRef abSuccess() As Boolean, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single, ByRef nTimeout As TimeSpan) As Boolean
        Dim oQuoteResult As CDistributionConn.CQuoteResult
        Dim sNativeInfo As String = String.Empty

        Try
            Try
                oQuoteResult = New CDistributionConn.CQuoteResult _
                    (Nothing, Nothing, dQuoteDate, nNumSymbols, asSymbols, Nothing, asExchange, anSymbolType)
                If Not moDistrConn.GetQuotesInternal(oQuoteResult) Then
                    Return False
                End If
                With oQuoteResult
                    abSuccess = .abSuccess
                    afOpen = .afOpen
                    afHigh = .afHigh
                    afLow = .afLow
                    afClose = .afClose
                    afVolume = .afVolume
                End With

                ReDim afOpenInt(nNumSymbols - 1)

                Return True
            Catch ex As Exception
                SetStatusMsg(ex.Message)
                CheckAbortException(ex)
                Return False
            End Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Writes the field read by StatusMessage, and each step overwrites it, so only the latest
    ''' message survives.
    ''' </summary>
    Private Sub SetStatusMsg(ByVal sFormat As String, ByVal ParamArray aoArg() As Object)
        msStatusMessage = String.Format(sFormat, aoArg)
    End Sub

    ''' <summary>
    ''' Polls roughly every millisecond. On each pass it lets the async result raise a stored error,
    ''' then checks cancel, then checks elapsed time against the budget. The Finally subtracts the
    ''' elapsed time even when an exception is thrown, so the ByRef budget is always spent. For
    ''' example, 30 s with completion after 4 s leaves 26 s.
    ''' </summary>
    Private Sub WaitResult(ByVal oResult As System.IAsyncResult, ByRef nTimeout As TimeSpan)
        Dim dStart As DateTime
        Try
            dStart = Date.Now
            Do While Not oResult.IsCompleted
                ' The cast requires the result to be a CNSAsyncResult. Both connection classes
                ' return those from their Begin methods here.
                CType(oResult, CNSAsyncResult).CheckForError()
                If mbCanceled Then Throw New CNSException(enuNSError.enuUserAbort)
                If nTimeout < Date.Now.Subtract(dStart) Then Throw New CNSException(enuNSError.enuTimeout)
                Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
            Loop
        Finally
            nTimeout = nTimeout.Subtract(Date.Now.Subtract(dStart))
        End Try
    End Sub

    ''' <summary>
    ''' Every operation calls this before working, so status and cancel never carry over from an
    ''' earlier call.
    ''' </summary>
    Private Sub ResetProcessStatus()
        moProcessResult = False
        mbProcessPending = True
        mbCanceled = False
        msStatusMessage = ""
    End Sub

    ''' <summary>
    ''' When runtime errors are on, every error is rethrown. When they are off, only a user abort is
    ''' rethrown, and the other errors are swallowed so the caller returns False and retries.
    ''' </summary>
    Private Sub CheckAbortException(ByVal e As Exception)

        If mbGenerateRunTimeErrors Then
            Throw e
        End If
        If TypeOf e Is CNSException Then
            If CType(e, CNSException).ErrorCode = enuNSError.enuUserAbort Then
                Throw e
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing while disconnected. A failed probe is logged and followed by Disconnect, so
    ''' mbConnected goes False and the caller's next check reconnects. nTimeout is passed through
    ''' unchanged; the callers here pass 10.
    ''' </summary>
    Public Sub CheckConnection(ByVal nTimeout As Integer)
        Dim sNativeInfo As String = String.Empty
        Try
            If Not mbConnected Then Exit Sub
            Try
                moDistrConn.CheckConnection(nTimeout)
            Catch ex As Exception
                Log("OmniData connection lost: " & ex.ToString())
                Disconnect()
            End Try
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

#Region " Class member variables "
    ''' <summary>
    ''' Set only by Initialize and never cleared in this class.
    ''' </summary>
    Private mbInitialized As Boolean
    Private msUser As String
    Private msPassword As String
    Private mnTimeout As TimeSpan
    ''' <summary>
    ''' Both counts are at least 1 after Initialize and bound the retry loops in GetHistory,
    ''' GetQuote and ConnectEx.
    ''' </summary>
    Private mnNumRetries As Int16
    Private mnNumLoginRetries As Int16
    Private moProcessResult As System.Object
    Private mbCanceled As Boolean
    Private msStatusMessage As String
    Private mbConnected As Boolean
    Private mbProcessPending As Boolean
    ''' <summary>
    ''' Both connection objects are created with the instance and reused across every connect and
    ''' disconnect, never replaced.
    ''' </summary>
    Private moGateConn As New CGatewayConn
    Private moDistrConn As New CDistributionConn
    Private moLoginResult As CGatewayConn.CLoginResult

    ''' <summary>
    ''' Defaults to False, so failures end in False results unless a caller opts in.
    ''' </summary>
    Private mbGenerateRunTimeErrors As Boolean

#End Region

End Class
