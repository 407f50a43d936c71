Option Strict On
Option Explicit On

Imports System.Threading

''' <summary>
''' Queues trade orders and hands them one at a time to a trade processor on a background thread
''' that the constructor starts. Callers push orders through the Add overloads, which wrap each
''' order with client identity and set a signal. WorkIt then drains the queue in one of two modes:
''' client mode sends orders over remoting to the endpoint set by SetURI, and server mode passes
''' them to the broker manager's trade processor in-process. Queue access is serialized by moLock,
''' and wake-ups use a manual-reset event that Enqueue sets and that Dequeue or Peek reset on an
''' empty queue. Queuing, sending and failures are appended to a shared log file through LogTP, and
''' ThreadStop ends the worker first by flag, then by abort.
''' </summary>
Friend Class CTradeProcessorWorker

    ''' <summary>
    ''' Pairs one order with the trade-plan key and client identity it was queued with. The client
    ''' path keeps it at the head of the queue until it is sent, and the server path may put it back
    ''' on the tail after a retry request.
    ''' </summary>
    Private Class CEventInfo
        ''' <summary>
        ''' Set only in the constructors. ProcessClient reads its TimeStamp to decide when an order
        ''' that keeps failing has waited too long, and LogTP writes its identity fields into every
        ''' order log line.
        ''' </summary>
        Public ReadOnly oInfo As NSTradeProcessorInterface.ITradeProcessorClientInfo
        Public oOrder As ObroVia.IOrder
        Public sTradePlanKey As String

        ''' <summary>
        ''' Builds the identity for an order created in this session: the customer number and user
        ''' name from goSecurity, the fixed product label "OT2009", a time-derived key and the
        ''' creation time. All of these come from one Now() reading, so the key and the passed time
        ''' are computed from the same instant.
        ''' </summary>
        Friend Sub New()
            ' Read once so that the key below and the time passed to CTradeProcessorInfo cannot
            ' straddle a second boundary.
            Dim dNow As Date = Now()
            oInfo = New NSTradeProcessorInterface.CTradeProcessorInfo( _
                modMain.goSecurity.CustomerNumber, _
                modMain.goSecurity.UserName, _
                "OT2009", _
                CreateSecurityKey(dNow), _
                dNow)
        End Sub

        ''' <summary>
        ''' Reuses identity supplied by the caller, for orders that arrive with their own client
        ''' information rather than coming from the local session.
        ''' </summary>
        Friend Sub New(ByVal oInfoSource As NSTradeProcessorInterface.ITradeProcessorClientInfo)
            oInfo = oInfoSource
        End Sub

        ''' <summary>
        ''' Derives a 16-character key from the creation time in UTC. It writes two digits of a
        ''' random offset, then one character of sSource for each of the 14 timestamp digits. Each
        ''' step adds the digit's 1-based position in "0123456789" to a running value and maps that
        ''' value into sSource, so each character depends on the offset and on all earlier digits.
        ''' </summary>
        Private Function CreateSecurityKey(ByVal dNowOriginal As Date) As String
            ' Converted to UTC, so the same instant gives the same digit string whatever the
            ' machine's time zone.
            Dim dNow As Date = dNowOriginal.ToUniversalTime()
            ' Lookup table for key characters; its length of 72 is the modulus used when picking
            ' each character.
            Dim sSource As String = "q0dx8w4t1kplcnzreg5so26uah7ibj9vfm3yQ0DXSO26UAH7IBJ9VFM8W4T1KPLCNZREG53Y"
            Dim sFirstChar As String
            ' Rnd returns a value in [0, 1), and CInt rounds to the nearest integer, so the offset
            ' ranges from 0 to 26 inclusive and always fits the two-digit format below.
            Dim nFirstCharIndex As Integer = CInt(Rnd() * 26)
            Dim nKey As Integer = 0
            Dim nChar As Integer
            Dim sSecurityString, sSecurityKey As String

            ' Every part is zero-padded, yyyyMMddHHmmss, so the string is 14 digits and the loop
            ' below runs 14 times.
            sSecurityString = Format(dNow.Year, "0000") & _
                Format(dNow.Month, "00") & _
                Format(dNow.Day, "00") & _
                Format(dNow.Hour, "00") & _
                Format(dNow.Minute, "00") & _
                Format(dNow.Second, "00")
            ' The offset is written in plain digits as the key's first two characters, for example
            ' 7 gives "07", and the same offset is also mixed into every later character.
            sSecurityKey = Format(nFirstCharIndex, "00")
            ' One key character per timestamp digit: 2 from the offset plus 14 here gives the
            ' 16-character result.
            For nChar = 0 To sSecurityString.Length - 1
                sFirstChar = sSecurityString.Substring(nChar, 1)
                ' InStr returns the 1-based position, so digit d adds d + 1. nKey carries over
                ' between digits instead of restarting at zero.
                nKey += CInt(InStr("0123456789", sFirstChar))
                If nKey >= 0 Then
                    ' Worked step with offset 5: the first digit "2" adds 3, giving (3 * 3 + 5)
                    ' Mod 72 = 14, so character 14 (0-based) of sSource is appended. If the next
                    ' digit is "0", it adds 1 to make 15, and (15 * 3 + 5) Mod 72 = 50 selects
                    ' character 50. The Mod keeps every index within 0 to 71.
                    nKey = (nKey * 3 + nFirstCharIndex) Mod sSource.Length
                    ' Substring is 0-based here, matching the Mod result; InStr above is 1-based.
                    sSecurityKey &= sSource.Substring(nKey, 1)
                End If
            Next

            ' Offset digits followed by the 14 mapped characters.
            Return sSecurityKey
        End Function

    End Class

    '======================================================================================================================================================================================
    Private Const LOG_LOCK_TIME_OUT As Integer = 10000

    ''' <summary>
    ''' Shared, so every worker instance in either mode goes through the same lock before writing
    ''' the log file.
    ''' </summary>
    Private Shared moThreadLockLog As New BradaTia.CNSLock("", "TradeProcessor Log Thread Lock", LOG_LOCK_TIME_OUT)
    ''' <summary>
    ''' Second shared lock around the file append; LogTP acquires it with an infinite wait.
    ''' </summary>
    Private Shared moLockLog As New ReaderWriterLock
    ''' <summary>
    ''' Runs WorkIt; created and started in the constructor and stopped by ThreadStop.
    ''' </summary>
    Private moThread As Thread
    ''' <summary>
    ''' Manual-reset, so it stays signalled while the queue holds items, and WorkIt keeps processing
    ''' without a new Set. Enqueue sets it, and Dequeue or Peek reset it when they find the queue
    ''' empty.
    ''' </summary>
    Private moSignalEvent As New ManualResetEvent(False)
    ''' <summary>
    ''' FIFO of pending orders. Enqueue, Dequeue, Peek, Count and ClearQueue access it under moLock.
    ''' </summary>
    Private moQueue As New Queue(Of CEventInfo)
    ''' <summary>
    ''' True sends queued orders to ProcessServer and False sends them to ProcessClient. It is set
    ''' only in the constructor.
    ''' </summary>
    Private mbServer As Boolean

    ''' <summary>
    ''' Milliseconds to wait for moLock or moLockURI. On expiry, ReaderWriterLock throws an
    ''' ApplicationException to the caller: from Add this reaches whoever queued the order, and from
    ''' the worker loop it reaches WorkIt's handler.
    ''' </summary>
    Private Const TIMEOUT As Integer = 2000
    ''' <summary>
    ''' Guards both the queue and mbStopThread, so ThreadStop's write waits for any queue operation
    ''' in progress.
    ''' </summary>
    Private moLock As New ReaderWriterLock
    ''' <summary>
    ''' Set by ThreadStop. WorkIt copies it under a reader lock once per loop pass.
    ''' </summary>
    Private mbStopThread As Boolean


    ''' <summary>
    ''' Guards the writes of msURI and mnSendTimeout in SetURI.
    ''' </summary>
    Private moLockURI As New ReaderWriterLock
    ''' <summary>
    ''' Remoting endpoint for client mode, built by SetURI. ProcessClient resolves both remote
    ''' interfaces from it on every attempt.
    ''' </summary>
    Private msURI As String
    ''' <summary>
    ''' Seconds after the order's client timestamp beyond which a failing client send is dropped.
    ''' Zero or a negative value skips the timeout check, so the order keeps being retried.
    ''' </summary>
    Private mnSendTimeout As Integer


    ''' <summary>
    ''' Starts the worker at once, so orders can be added right after construction. The mode chosen
    ''' here decides which path drains the queue for the whole life of the instance.
    ''' </summary>
    Public Sub New(ByVal bServer As Boolean)
        mbServer = bServer
        ' The thread must exist before ThreadState or ThreadStop is used, since both read moThread
        ' without a Nothing check.
        moThread = New Thread(AddressOf WorkIt)
        moThread.Name = "CTradeProcessorWorker"
        moThread.Start()
    End Sub

    ''' <summary>
    ''' Worker loop: it waits up to one second for the signal, handles at most one queued order per
    ''' pass, then checks the stop flag. Because the event stays set while items remain, consecutive
    ''' passes drain a backlog with a 10 ms pause between orders. The one-second timeout makes the
    ''' loop check the stop flag even while the queue is idle.
    ''' </summary>
    Private Sub WorkIt()
        Dim bStopThread As Boolean

        Do
            Try

                ' Returns False after 1000 ms without a signal and falls through to the stop
                ' check, which bounds how long a stop request goes unseen on an idle queue.
                If moSignalEvent.WaitOne(1000, False) Then
                    ' The count is checked here, and the chosen path then peeks or dequeues under
                    ' the lock; both paths also return quietly when they find nothing.
                    If moQueue.Count > 0 Then
                        If mbServer Then
                            ProcessServer()
                        Else
                            ProcessClient()
                        End If
                        ' Short pause between orders so that a long backlog does not keep the
                        ' thread busy without a break.
                        Threading.Thread.Sleep(10)
                    End If
                End If

                ' Read under the lock into a local, so the Loop Until test uses a value read while
                ' ThreadStop cannot be writing it.
                moLock.AcquireReaderLock(TIMEOUT)
                bStopThread = mbStopThread
                moLock.ReleaseReaderLock()
            Catch ex As ThreadAbortException

            Catch ex As Exception
                ' An abort wrapped in another exception, for example one surfacing through a
                ' remoting call, ends the loop. A direct ThreadAbortException is caught by the
                ' empty handler above, and the runtime raises it again at the end of that handler,
                ' which also ends the thread.
                If TypeOf ex.InnerException Is ThreadAbortException Then
                    Exit Do
                Else
                    ' Other failures, including lock timeouts from Peek or Dequeue inside the
                    ' process methods, are logged, and the loop goes on to its next pass.
                    ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, True)
                End If
            End Try
        Loop Until bStopThread = True
    End Sub

    ''' <summary>
    ''' Client mode: sends the head order to the remote trade processor and removes it only once the
    ''' outcome is final. A failed send leaves the order at the head, to be retried on the next
    ''' WorkIt pass. Orders therefore go out in queue order, and a failing head holds back those
    ''' behind it until it is sent, rejected for version, or timed out.
    ''' </summary>
    Private Sub ProcessClient()
        Dim bStatus As Boolean
        Dim bRemove As Boolean
        ' Peek rather than Dequeue, so the order survives a failed send. Peek runs before the Try,
        ' so a lock timeout here goes to WorkIt's handler.
        Dim oEventInfo As CEventInfo = Peek()
        Dim oOrder As NSTradeProcessorInterface.ITradeProcessorOrder
        Dim tp As NSTradeProcessorInterface.ITradeProcessor
        Dim vi As NSTradeProcessorInterface.ITradeProcessorVersion
        Dim oType As Type
        Dim nVersion As Integer

        'If we can't peek it, then there's nothing there
        If oEventInfo Is Nothing Then
            Exit Sub
        End If

        Try
            oType = GetType(NSTradeProcessorInterface.ITradeProcessorVersion)
            ' Activator.GetObject builds a remoting proxy for the URI. Connection problems show up
            ' on the first real call, GetInterfaceVersion, and land in the handler below as a
            ' retryable failure.
            vi = CType(Activator.GetObject(oType, msURI), NSTradeProcessorInterface.ITradeProcessorVersion)
            ' The version is checked on every send, so a processor replaced by an incompatible one
            ' is detected on the next order.
            nVersion = vi.GetInterfaceVersion()

            ' Only interface version 1 is accepted. For any other value the order is dropped and
            ' the received version logged, and the exception thrown next is logged by the handler
            ' below. bRemove stops that handler from applying the timeout or pausing.
            If nVersion <> 1 Then
                Dequeue()
                bRemove = True
                LogTP(oEventInfo.oInfo, oEventInfo.oOrder, ObroVia.modLocalize.TL("Invalid TradeProcessor version. Received V%1", CType(nVersion, Object)))
                ' The %1 placeholder is filled with the product label by TL, and the localized
                ' message ends up in the failure log line.
                Throw New BradaTia.CException(ObroVia.modLocalize.TL("The TradeProcessor no longer supports this version of %1.\nPlease update to the latest version!", "OT2009"))
            End If

            oType = GetType(NSTradeProcessorInterface.ITradeProcessor)
            ' Second proxy at the same URI, this time for the order interface itself.
            tp = CType(Activator.GetObject(oType, msURI), NSTradeProcessorInterface.ITradeProcessor)

            ' Translates the order to the remoting order type with the
            ' IOrder-to-ITradeProcessorOrder overload of ConvertOrder.
            oOrder = ConvertOrder(oEventInfo.oOrder)
            ' bStatus is only logged below. Whatever status comes back, a call that returns
            ' without throwing counts as delivered, and the order is removed.
            tp.SendOrder(oEventInfo.oInfo, oEventInfo.sTradePlanKey, oOrder, bStatus)

            ' Removes the order that Peek returned. bRemove is set next to it, so the handler
            ' knows the order is already gone if the logging after it throws.
            Dequeue()
            bRemove = True
            ' The Boolean status is concatenated as True or False at the end of the action text.
            LogTP(oEventInfo.oInfo, oEventInfo.oOrder, "Sent to TradeProcessor. Status: " & bStatus)

        Catch ex As ThreadAbortException

        Catch ex As Exception
            ' An abort wrapped in another exception leaves the order at the head without logging,
            ' and WorkIt's loop then decides whether to stop.
            If TypeOf ex.InnerException Is ThreadAbortException Then
                Exit Sub
            Else
                ' Failures with a complete order and identity are written to the order log.
                ' Otherwise the exception goes to the general error log, because LogTP needs both
                ' objects to build its line.
                If (Not oEventInfo Is Nothing) AndAlso (Not oEventInfo.oOrder Is Nothing) AndAlso (Not oEventInfo.oInfo Is Nothing) Then
                    ' Err.Number is the Visual Basic error number matching the caught exception;
                    ' the full exception text follows it.
                    LogTP(oEventInfo.oInfo, oEventInfo.oOrder, "Failed to send: Error " & Err.Number.ToString & ": " & ex.ToString)
                    ' Only an order still at the head gets the timeout check and the retry pause;
                    ' a version rejection or a failure after removal skips both.
                    If Not bRemove Then
                        ' A non-positive timeout disables expiry, so the order is retried until it
                        ' is sent.
                        If (mnSendTimeout > 0) Then
                            ' Example: with mnSendTimeout 30 and an order stamped 10:00:00, the
                            ' first failure after 10:00:30 drops it, while a failure at 10:00:20
                            ' keeps it for another attempt. Because of the one-second pause per
                            ' failure, the order is tried roughly once a second until then.
                            If (oEventInfo.oInfo.TimeStamp.AddSeconds(mnSendTimeout) < Now) Then
                                ' Logged before the removal, so the log shows why the order
                                ' disappeared.
                                LogTP(oEventInfo.oInfo, oEventInfo.oOrder, "Failed to send. Reached timeout. Removing order from queue.")
                                ' After this removal the one-second pause below still runs before
                                ' the next pass.
                                Dequeue()
                            End If
                        End If
                        ' wait a second.
                        Thread.Sleep(1000)
                    End If
                Else
                    ' No order context is available, so the exception goes to the application
                    ' error log instead.
                    ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, True)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Server mode: takes the head order off the queue before processing, so each attempt is one
    ''' try. The order comes back only when the processor's result asks for a retry, and it then
    ''' goes to the tail, behind orders queued in the meantime. An exception is logged, and the
    ''' order is not queued again.
    ''' </summary>
    Private Sub ProcessServer()
        ' Dequeue returns Nothing on an empty queue. It runs before the Try, so a lock timeout
        ' here reaches WorkIt's handler.
        Dim oEventInfo As CEventInfo = Dequeue()

        If oEventInfo Is Nothing Then
            Exit Sub
        End If

        Try
            ' Passed to ProcessOrder and read back afterwards; only its Retry flag is consulted
            ' here.
            Dim oResult As New CTradeProcessorServer.CProcessOrderResult
            ' goBrokerManager must hold a CBrokerManager. Otherwise the CType throws
            ' InvalidCastException, which the handler below logs against the order.
            With CType(BradaTia.modUtilityMain.goBrokerManager, CBrokerManager).TradeProcessor
                ' A retried order re-enters through Enqueue, which sets the signal again and
                ' writes another "Queued" line, so a repeating retry shows in the log as repeated
                ' queue entries.
                .ProcessOrder(oEventInfo.oInfo, oEventInfo.sTradePlanKey, oEventInfo.oOrder, oResult)
                'They asked for a retry
                If oResult.Retry Then
                    ' enqueue order back into queue
                    Enqueue(oEventInfo.oInfo, oEventInfo)
                End If
            End With

        Catch ex As ThreadAbortException

        Catch ex As Exception
            ' An abort wrapped in another exception returns without logging, and WorkIt's loop
            ' then handles the stop.
            If TypeOf ex.InnerException Is ThreadAbortException Then
                Exit Sub
            Else
                ' As in ProcessClient, the order log is used only when both the order and its
                ' identity are present, because LogTP reads fields from both.
                If (Not oEventInfo Is Nothing) AndAlso (Not oEventInfo.oOrder Is Nothing) AndAlso (Not oEventInfo.oInfo Is Nothing) Then
                    LogTP(oEventInfo.oInfo, oEventInfo.oOrder, "Failed to process order: Error " & Err.Number.ToString & ": " & ex.ToString)
                Else
                    ' No order context is available, so the failure goes to the application error
                    ' log.
                    ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, True)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the order part of a log line: symbol, exchange, action with quantity, order type and
    ''' time in force. For example, symbol XYZ on exchange ABC for 100 shares yields "XYZ, ABC,
    ''' &lt;action&gt; 100 shares, &lt;type&gt;, &lt;tif&gt;", where the three texts come from
    ''' COrderUtils. oOrder must not be Nothing.
    ''' </summary>
    Public Shared Function OrderDescription(ByVal oOrder As ObroVia.IOrder) As String

        OrderDescription = oOrder.Symbol & _
            ", " & oOrder.Exchange & _
            ", " & OTBrokerageUtility2009.COrderUtils.OrderActionToString(oOrder.OrderAction) & _
            " " & oOrder.Quantity & _
            " shares, " & OTBrokerageUtility2009.COrderUtils.OrderTypeToString(oOrder.OrderType) & _
            ", " & OTBrokerageUtility2009.COrderUtils.OrderTIFToString(oOrder.TimeInForce)
    End Function

    ''' <summary>
    ''' Formats one order log line: the order description, the action text, the client's customer
    ''' number, full name, computer user, machine name and product, then the order's remote ID, all
    ''' comma-separated. It writes the line through the string overload, and both oInfo and oOrder
    ''' must be set.
    ''' </summary>
    Public Shared Sub LogTP(ByVal oInfo As NSTradeProcessorInterface.ITradeProcessorClientInfo, _
    ByVal oOrder As ObroVia.IOrder, ByVal sAction As String)
        ' Read first so that the remote ID goes last in the line, after the client fields.
        Dim sRemoteID As String = oOrder.RemoteID

        LogTP(OrderDescription(oOrder) & _
            ", " & sAction & _
            ", " & oInfo.CustNum & _
            ", " & oInfo.FullName & _
            ", " & oInfo.ComputerUser & _
            ", " & oInfo.MachineName & _
            ", " & oInfo.Product & _
            ", " & sRemoteID)
    End Sub

    ''' <summary>
    ''' Appends one line to TradeProcessorClient.txt in the application folder. The line is written
    ''' while both shared locks are held: the named lock is acquired first, then the
    ''' ReaderWriterLock, and the Finally releases them in the same order.
    ''' </summary>
    Public Shared Sub LogTP(ByVal sMessage As String)
        ' Acquired before the Try, so if it throws, nothing is released and the error reaches the
        ' caller directly.
        moThreadLockLog.AcquireWriterLock()
        ' -1 waits indefinitely, so a contended log write blocks instead of failing.
        moLockLog.AcquireWriterLock(-1)
        Try
            Try
                ' Each line is the local time as text, a space, the message and CRLF.
                ' AppendAllText creates the file if it does not exist.
                System.IO.File.AppendAllText(BradaTia.modAppUtils.AppPath & "\TradeProcessorClient.txt", Now.ToString & " " & sMessage & vbCrLf)
            Catch ex As Exception
                ' Write errors propagate to the caller after the Finally has released both locks.
                ' When the caller is one of the worker handlers, the exception escapes to WorkIt's
                ' handler.
                Throw ex
            End Try

        Finally
            ' Released unconditionally, since reaching the Try means the acquire above succeeded.
            moThreadLockLog.ReleaseWriterLock()
            ' Releases only when this thread actually holds the writer lock.
            If moLockLog.IsWriterLockHeld Then
                moLockLog.ReleaseWriterLock()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reports the worker thread's state, for example Stopped once WorkIt has returned or the
    ''' thread has been aborted.
    ''' </summary>
    Friend ReadOnly Property ThreadState() As ThreadState
        Get
            ThreadState = moThread.ThreadState
        End Get
    End Property

    ''' <summary>
    ''' Asks the worker to stop, polls every 20 ms for up to two seconds until its state is Stopped,
    ''' and aborts it if it has not stopped by then. WorkIt sees the flag only after its current
    ''' wait (up to one second) plus any processing, and a pass that includes a send or the client's
    ''' one-second pause may not finish within the window. All errors here, including a lock
    ''' timeout, are discarded.
    ''' </summary>
    Friend Sub ThreadStop()
        Dim dWaitTill As Date
        Try
            ' Setting the flag through the queue lock means it waits for any Enqueue, Dequeue or
            ' Peek in progress, up to TIMEOUT.
            moLock.AcquireWriterLock(TIMEOUT)
            Me.mbStopThread = True
            moLock.ReleaseWriterLock()
            dWaitTill = Now()
            ' Polls on wall-clock time: dWaitTill holds the start time, and the bound is two
            ' seconds after it.
            Do Until Now() >= dWaitTill.AddSeconds(2) Or moThread.ThreadState = ThreadState.Stopped
                Threading.Thread.Sleep(20)
            Loop

            'If it has not stopped yet, abort the thread.
            If (moThread.ThreadState <> ThreadState.Stopped) Then
                ' Raises ThreadAbortException in the worker, and its handlers treat this as the
                ' end of the loop.
                moThread.Abort()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub SetURI(ByVal sIPAddress As String, ByVal nPort As Integer, ByVal nSendTimeout As Integer)
        moLockURI.AcquireWriterLock(TIMEOUT)
        Try
            ' The host text is inserted as given, with the port converted by CStr and the fixed
            ' object name appended.
            Me.msURI = "tcp://" & sIPAddress & ":" & CStr(nPort) & "/TradeProcessor.NotifyOrder"
            ' Stored with the URI under the same lock, so the two values change together.
            mnSendTimeout = nSendTimeout
        Finally
            ' Released before logging, so a slow log write does not hold the URI lock.
            moLockURI.ReleaseWriterLock()
        End Try
        ' A 60-dash separator line and the new endpoint mark in the log where the endpoint
        ' changed.
        LogTP(vbCrLf & New String("-"c, 60) & vbCrLf & "TradeProcessor set to: " & sIPAddress & ":" & CStr(nPort))
    End Sub

    ''' <summary>
    ''' Queue length read under the reader lock; a lock timeout throws to the caller.
    ''' </summary>
    Private ReadOnly Property Count() As Integer
        Get
            moLock.AcquireReaderLock(TIMEOUT)
            Try
                ' Return inside the Try still runs the Finally, so the reader lock is released.
                Return moQueue.Count

            Finally
                moLock.ReleaseReaderLock()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Empties pending orders under the writer lock. The signal is left as it is, and the next Peek
    ''' or Dequeue finds the queue empty and resets it.
    ''' </summary>
    Private Sub ClearQueue()
        moLock.AcquireWriterLock(TIMEOUT)
        Try
            moQueue.Clear()
        Finally
            moLock.ReleaseWriterLock()
        End Try
        ' Logged after the lock is released, as in Enqueue.
        LogTP("Queue cleared")
    End Sub

    '======================================================================================================================================================================================
    Friend Shared Function ConvertOrder(ByVal oOrderSource As NSTradeProcessorInterface.ITradeProcessorOrder) As ObroVia.IOrder
        ' Maps a remoting order back to a local COrder: plain fields are copied directly, and each
        ' enum is translated by member name. Unmapped values fall back to defaults that differ per
        ' field: unknown for symbol type, periodicity, order event and time in force, Buy for
        ' order action, AtStop for order type and Shares for volume type. A field added to either
        ' interface needs a line here and in the reverse overload.
        Dim oOrderDest As ObroVia.IOrder = New OTBrokerageUtility2009.COrder

        ' Strings, prices, dates and flags are assigned directly; only enumerations go through
        ' Select Case, because the two interfaces declare separate enum types.
        oOrderDest.AccountName = oOrderSource.AccountName
        oOrderDest.Symbol = oOrderSource.Symbol
        oOrderDest.Country = oOrderSource.Country
        oOrderDest.Exchange = oOrderSource.Exchange
        ' Each case pairs same-named members; any value without a case becomes unknown.
        Select Case oOrderSource.SymbolType
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.BalanceOfPayments : oOrderDest.SymbolType = ObroVia.enuSymbolType.BalanceOfPayments
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.BondRating : oOrderDest.SymbolType = ObroVia.enuSymbolType.BondRating
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.ConsumerPriceIndex : oOrderDest.SymbolType = ObroVia.enuSymbolType.ConsumerPriceIndex
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.CorpOrMuniBond : oOrderDest.SymbolType = ObroVia.enuSymbolType.CorpOrMuniBond
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.GovernmentBond : oOrderDest.SymbolType = ObroVia.enuSymbolType.GovernmentBond
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.GovernmentNote : oOrderDest.SymbolType = ObroVia.enuSymbolType.GovernmentNote
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.IndustrialProd : oOrderDest.SymbolType = ObroVia.enuSymbolType.IndustrialProd
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.Intrest : oOrderDest.SymbolType = ObroVia.enuSymbolType.Intrest
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.LeadingIndicator : oOrderDest.SymbolType = ObroVia.enuSymbolType.LeadingIndicator
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.MoneySupply : oOrderDest.SymbolType = ObroVia.enuSymbolType.MoneySupply
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.NonFarmPayroll : oOrderDest.SymbolType = ObroVia.enuSymbolType.NonFarmPayroll
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.Options : oOrderDest.SymbolType = ObroVia.enuSymbolType.Options
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.QuarterlyGDP : oOrderDest.SymbolType = ObroVia.enuSymbolType.QuarterlyGDP
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.RateOfChange : oOrderDest.SymbolType = ObroVia.enuSymbolType.RateOfChange
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.Stocks : oOrderDest.SymbolType = ObroVia.enuSymbolType.Stocks
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.TBill : oOrderDest.SymbolType = ObroVia.enuSymbolType.TBill
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.TradeWeightedDollar : oOrderDest.SymbolType = ObroVia.enuSymbolType.TradeWeightedDollar
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.unknown : oOrderDest.SymbolType = ObroVia.enuSymbolType.unknown
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.USUnemploymentRate : oOrderDest.SymbolType = ObroVia.enuSymbolType.USUnemploymentRate
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.WeeklyUnemploymentClaim : oOrderDest.SymbolType = ObroVia.enuSymbolType.WeeklyUnemploymentClaim
            Case Else : oOrderDest.SymbolType = ObroVia.enuSymbolType.unknown
        End Select
        ' Copied directly between the interfaces, like the other non-enum fields.
        oOrderDest.PriceFactor = oOrderSource.PriceFactor
        oOrderDest.Margin = oOrderSource.Margin
        ' The member names differ only in case (no_periodic_processing vs No_Periodic_Processing);
        ' any other unmatched value becomes unknown.
        Select Case oOrderSource.Periodicity
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.no_periodic_processing : oOrderDest.Periodicity = ObroVia.enuPeriodicity.No_Periodic_Processing
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Daily : oOrderDest.Periodicity = ObroVia.enuPeriodicity.Daily
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.EveryFiveMinutes : oOrderDest.Periodicity = ObroVia.enuPeriodicity.EveryFiveMinutes
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.EveryHour : oOrderDest.Periodicity = ObroVia.enuPeriodicity.EveryHour
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.EveryMinute : oOrderDest.Periodicity = ObroVia.enuPeriodicity.EveryMinute
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Monthly : oOrderDest.Periodicity = ObroVia.enuPeriodicity.Monthly
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Quarterly : oOrderDest.Periodicity = ObroVia.enuPeriodicity.Quarterly
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Weekly : oOrderDest.Periodicity = ObroVia.enuPeriodicity.Weekly
            Case Else : oOrderDest.Periodicity = ObroVia.enuPeriodicity.unknown
        End Select
        ' Prices, dates and message are copied unchanged, with no validation or rounding.
        oOrderDest.Compression = oOrderSource.Compression
        oOrderDest.Acknowledged = oOrderSource.Acknowledged
        oOrderDest.BarExecutedDate = oOrderSource.BarExecutedDate
        oOrderDest.BarSubmittedDate = oOrderSource.BarSubmittedDate
        oOrderDest.LastPrice = oOrderSource.LastPrice
        oOrderDest.DiscPrice = oOrderSource.DiscPrice
        oOrderDest.LimitPrice = oOrderSource.LimitPrice
        oOrderDest.StopPrice = oOrderSource.StopPrice
        oOrderDest.TrailOffset = oOrderSource.TrailOffset
        oOrderDest.ExecutionDate = oOrderSource.ExecutionDate
        oOrderDest.ExecutionPrice = oOrderSource.ExecutionPrice
        oOrderDest.Message = oOrderSource.Message

        ' An unrecognized action becomes Buy, not an unknown marker, so an invalid value cannot be
        ' told apart from a real buy after conversion.
        Select Case oOrderSource.OrderAction
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Buy : oOrderDest.OrderAction = ObroVia.IOrder.enuOrderAction.Buy
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Sell : oOrderDest.OrderAction = ObroVia.IOrder.enuOrderAction.Sell
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.ShortSale : oOrderDest.OrderAction = ObroVia.IOrder.enuOrderAction.ShortSale
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.CancelReplace : oOrderDest.OrderAction = ObroVia.IOrder.enuOrderAction.CancelReplace
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Cancel : oOrderDest.OrderAction = ObroVia.IOrder.enuOrderAction.Cancel
            Case Else : oOrderDest.OrderAction = ObroVia.IOrder.enuOrderAction.Buy
        End Select
        oOrderDest.OrderAtTime = oOrderSource.OrderAtTime
        oOrderDest.OrderDate = oOrderSource.OrderDate
        ' There is no explicit case for unknown; the Else branch maps it and any other unmatched
        ' value to unknown.
        Select Case oOrderSource.OrderEvent
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.AutoExpired : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.AutoExpired
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Executed : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Executed
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Error : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Error
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Expired : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Expired
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Canceled : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Canceled
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.OrderLive : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.OrderLive
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.PartiallyExecuted : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.PartiallyExecuted
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Received : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Received
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Rejected : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Rejected
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.BracketOrderNotExecuted : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.BracketOrderNotExecuted
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Cancelable : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.Cancelable
            Case Else : oOrderDest.OrderEvent = ObroVia.IOrder.enuOrderEvent.unknown
        End Select
        ' Order numbers and quantities are copied as they are; the quantity printed by
        ' OrderDescription comes from here after conversion.
        oOrderDest.OrderNumber = oOrderSource.OrderNumber
        ' An unmatched order type becomes AtStop rather than Unknown, while an explicit Unknown
        ' maps to Unknown.
        Select Case oOrderSource.OrderType
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbCloseReenter1 : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.ArbCloseReenter1
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbCloseReenter2 : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.ArbCloseReenter2
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbOpenReenter1 : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.ArbOpenReenter1
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbOpenReenter2 : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.ArbOpenReenter2
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtMOO : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.AtMOO
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtMOC : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.AtMOC
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtMarket : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.AtMarket
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtStop : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.AtStop
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOCancelSource : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.BOCancelSource
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOCancelTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.BOCancelTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOCancelTargetDualComplete : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.BOCancelTargetDualComplete
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOSource : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.BOSource
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOStopLoss : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.BOStopLoss
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOStopLossTgt : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.BOStopLossTgt
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.[Error] : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.[Error]
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.LimitOnClose : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.LimitOnClose
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.LimitOnOpen : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.LimitOnOpen
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.LimitSpreadCross : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.LimitSpreadCross
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.MarketOnClose : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.MarketOnClose
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.MarketOnOpen : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.MarketOnOpen
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OTONotOptionGroupDel : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.OTONotOptionGroupDel
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OTONotOptionGroupSh : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.OTONotOptionGroupSh
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionExecute : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.OptionExecute
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadCreateTrailing : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.SpreadCreateTrailing
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadMarket : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.SpreadMarket
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadMarketToLimit : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.SpreadMarketToLimit
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadMidPoint : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.SpreadMidPoint
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.Stop : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.Stop
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.StopLimit : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.StopLimit
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.StopLoss : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.StopLoss
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.Unknown : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.Unknown
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionExercise : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.OptionExercise
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionNakedExecute : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.OptionNakedExecute
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionNakedExercise : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.OptionNakedExercise
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCCreateStop : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCCreateStop
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCCreateStopLossAndTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCCreateStopLossAndTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCCreateStopLossTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCCreateStopLossTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCDeleteStopLossAndTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCDeleteStopLossAndTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCDeleteStopLossTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCDeleteStopLossTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCModifyStop : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCModifyStop
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCOCAStopLossTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCOCAStopLossTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCTrailing : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.STCTrailing
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.StopLossTarget : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.StopLossTarget
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopCloseExecutions : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.TrailingStopCloseExecutions
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopCloseSharesRemaining : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.TrailingStopCloseSharesRemaining
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopOpenExecutions : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.TrailingStopOpenExecutions
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopOpenSharesRemaining : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.TrailingStopOpenSharesRemaining
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.VenueRouting : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.VenueRouting
            Case Else : oOrderDest.OrderType = ObroVia.IOrder.enuOrderType.AtStop
        End Select
        ' Identity and routing fields, including RemoteID, which LogTP prints at the end of each
        ' line.
        oOrderDest.OrigTraderID = oOrderSource.OrigTraderID
        oOrderDest.Quantity = oOrderSource.Quantity
        oOrderDest.QuantityFilled = oOrderSource.QuantityFilled
        oOrderDest.QuantityRemaining = oOrderSource.QuantityRemaining
        oOrderDest.QuantityInPosition = oOrderSource.QuantityInPosition
        oOrderDest.RemoteID = oOrderSource.RemoteID
        oOrderDest.Replaceable = oOrderSource.Replaceable
        oOrderDest.Route = oOrderSource.Route

        ' Seven named values map one to one, and anything else becomes unknown.
        Select Case oOrderSource.TimeInForce
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.Day : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.Day
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.FillOrKill : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.FillOrKill
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.GoodTilCancel : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.GoodTilCancel
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.GoodTilDate : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.GoodTilDate
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.ImmedOrCancel : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.ImmedOrCancel
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.unknown : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.unknown
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.WaitTillMarketOpen : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.WaitTillMarketOpen
            Case Else : oOrderDest.TimeInForce = ObroVia.IOrder.enuTimeInForce.unknown
        End Select
        ' Token and trader IDs are copied unchanged.
        oOrderDest.Token = oOrderSource.Token
        oOrderDest.TraderID = oOrderSource.TraderID
        oOrderDest.Submitted = oOrderSource.Submitted

        ' An unmatched volume type becomes Shares.
        Select Case oOrderSource.VolumeType
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuVolumeType.Percent : oOrderDest.VolumeType = ObroVia.IOrder.enuVolumeType.Percent
            Case NSTradeProcessorInterface.ITradeProcessorOrder.enuVolumeType.Shares : oOrderDest.VolumeType = ObroVia.IOrder.enuVolumeType.Shares
            Case Else : oOrderDest.VolumeType = ObroVia.IOrder.enuVolumeType.Shares
        End Select

        ' Returns a new COrder instance built here.
        ConvertOrder = oOrderDest

    End Function

    '======================================================================================================================================================================================
    Friend Shared Function ConvertOrder(ByVal oOrderSource As ObroVia.IOrder) As NSTradeProcessorInterface.ITradeProcessorOrder
        ' Reverse mapping, used by ProcessClient before SendOrder. It handles the same fields with
        ' the same per-field fallbacks as the overload above, so the members paired by name there
        ' are paired here too.
        Dim oOrderDest As NSTradeProcessorInterface.ITradeProcessorOrder = New NSTradeProcessorInterface.CTradeProcessorOrder

        ' Direct assignments in the same order as the other overload, which makes it easier to
        ' check both lists against each other.
        oOrderDest.AccountName = oOrderSource.AccountName
        oOrderDest.Symbol = oOrderSource.Symbol
        oOrderDest.Country = oOrderSource.Country
        oOrderDest.Exchange = oOrderSource.Exchange
        ' Same name-for-name pairing as above; values without a case become unknown.
        Select Case oOrderSource.SymbolType
            Case ObroVia.enuSymbolType.BalanceOfPayments : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.BalanceOfPayments
            Case ObroVia.enuSymbolType.BondRating : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.BondRating
            Case ObroVia.enuSymbolType.ConsumerPriceIndex : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.ConsumerPriceIndex
            Case ObroVia.enuSymbolType.CorpOrMuniBond : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.CorpOrMuniBond
            Case ObroVia.enuSymbolType.GovernmentBond : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.GovernmentBond
            Case ObroVia.enuSymbolType.GovernmentNote : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.GovernmentNote
            Case ObroVia.enuSymbolType.IndustrialProd : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.IndustrialProd
            Case ObroVia.enuSymbolType.Intrest : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.Intrest
            Case ObroVia.enuSymbolType.LeadingIndicator : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.LeadingIndicator
            Case ObroVia.enuSymbolType.MoneySupply : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.MoneySupply
            Case ObroVia.enuSymbolType.NonFarmPayroll : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.NonFarmPayroll
            Case ObroVia.enuSymbolType.Options : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.Options
            Case ObroVia.enuSymbolType.QuarterlyGDP : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.QuarterlyGDP
            Case ObroVia.enuSymbolType.RateOfChange : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.RateOfChange
            Case ObroVia.enuSymbolType.Stocks : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.Stocks
            Case ObroVia.enuSymbolType.TBill : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.TBill
            Case ObroVia.enuSymbolType.TradeWeightedDollar : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.TradeWeightedDollar
            Case ObroVia.enuSymbolType.unknown : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.unknown
            Case ObroVia.enuSymbolType.USUnemploymentRate : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.USUnemploymentRate
            Case ObroVia.enuSymbolType.WeeklyUnemploymentClaim : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.WeeklyUnemploymentClaim
            Case Else : oOrderDest.SymbolType = NSTradeProcessorInterface.ITradeProcessorOrder.enuSymbolType.unknown
        End Select
        oOrderDest.PriceFactor = oOrderSource.PriceFactor
        oOrderDest.Margin = oOrderSource.Margin
        ' The casing difference for no_periodic_processing is the same as in the other direction.
        Select Case oOrderSource.Periodicity
            Case ObroVia.enuPeriodicity.No_Periodic_Processing : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.no_periodic_processing
            Case ObroVia.enuPeriodicity.Daily : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Daily
            Case ObroVia.enuPeriodicity.EveryFiveMinutes : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.EveryFiveMinutes
            Case ObroVia.enuPeriodicity.EveryHour : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.EveryHour
            Case ObroVia.enuPeriodicity.EveryMinute : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.EveryMinute
            Case ObroVia.enuPeriodicity.Monthly : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Monthly
            Case ObroVia.enuPeriodicity.Quarterly : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Quarterly
            Case ObroVia.enuPeriodicity.Weekly : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.Weekly
            Case Else : oOrderDest.Periodicity = NSTradeProcessorInterface.ITradeProcessorOrder.enuPeriodicity.unknown
        End Select
        oOrderDest.Compression = oOrderSource.Compression
        oOrderDest.Acknowledged = oOrderSource.Acknowledged
        oOrderDest.BarExecutedDate = oOrderSource.BarExecutedDate
        oOrderDest.BarSubmittedDate = oOrderSource.BarSubmittedDate
        oOrderDest.LastPrice = oOrderSource.LastPrice
        oOrderDest.DiscPrice = oOrderSource.DiscPrice
        oOrderDest.LimitPrice = oOrderSource.LimitPrice
        oOrderDest.StopPrice = oOrderSource.StopPrice
        oOrderDest.TrailOffset = oOrderSource.TrailOffset
        oOrderDest.ExecutionDate = oOrderSource.ExecutionDate
        oOrderDest.ExecutionPrice = oOrderSource.ExecutionPrice
        oOrderDest.Message = oOrderSource.Message
        ' As in the other direction, an unmatched action becomes Buy.
        Select Case oOrderSource.OrderAction
            Case ObroVia.IOrder.enuOrderAction.Buy : oOrderDest.OrderAction = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Buy
            Case ObroVia.IOrder.enuOrderAction.Sell : oOrderDest.OrderAction = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Sell
            Case ObroVia.IOrder.enuOrderAction.ShortSale : oOrderDest.OrderAction = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.ShortSale
            Case ObroVia.IOrder.enuOrderAction.CancelReplace : oOrderDest.OrderAction = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.CancelReplace
            Case ObroVia.IOrder.enuOrderAction.Cancel : oOrderDest.OrderAction = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Cancel
            Case Else : oOrderDest.OrderAction = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderAction.Buy
        End Select
        oOrderDest.OrderAtTime = oOrderSource.OrderAtTime
        oOrderDest.OrderDate = oOrderSource.OrderDate
        ' Unmatched events, including unknown, fall to the Else branch and become unknown.
        Select Case oOrderSource.OrderEvent
            Case ObroVia.IOrder.enuOrderEvent.AutoExpired : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.AutoExpired
            Case ObroVia.IOrder.enuOrderEvent.Executed : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Executed
            Case ObroVia.IOrder.enuOrderEvent.Error : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Error
            Case ObroVia.IOrder.enuOrderEvent.Expired : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Expired
            Case ObroVia.IOrder.enuOrderEvent.Canceled : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Canceled
            Case ObroVia.IOrder.enuOrderEvent.OrderLive : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.OrderLive
            Case ObroVia.IOrder.enuOrderEvent.PartiallyExecuted : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.PartiallyExecuted
            Case ObroVia.IOrder.enuOrderEvent.Received : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Received
            Case ObroVia.IOrder.enuOrderEvent.Rejected : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Rejected
            Case ObroVia.IOrder.enuOrderEvent.BracketOrderNotExecuted : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.BracketOrderNotExecuted
            Case ObroVia.IOrder.enuOrderEvent.Cancelable : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.Cancelable
            Case Else : oOrderDest.OrderEvent = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderEvent.unknown
        End Select
        oOrderDest.OrderNumber = oOrderSource.OrderNumber
        ' Unmatched order types become AtStop, matching the fallback of the other overload.
        Select Case oOrderSource.OrderType
            Case ObroVia.IOrder.enuOrderType.ArbCloseReenter1 : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbCloseReenter1
            Case ObroVia.IOrder.enuOrderType.ArbCloseReenter2 : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbCloseReenter2
            Case ObroVia.IOrder.enuOrderType.ArbOpenReenter1 : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbOpenReenter1
            Case ObroVia.IOrder.enuOrderType.ArbOpenReenter2 : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.ArbOpenReenter2
            Case ObroVia.IOrder.enuOrderType.AtMOO : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtMOO
            Case ObroVia.IOrder.enuOrderType.AtMOC : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtMOC
            Case ObroVia.IOrder.enuOrderType.AtMarket : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtMarket
            Case ObroVia.IOrder.enuOrderType.AtStop : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtStop
            Case ObroVia.IOrder.enuOrderType.BOCancelSource : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOCancelSource
            Case ObroVia.IOrder.enuOrderType.BOCancelTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOCancelTarget
            Case ObroVia.IOrder.enuOrderType.BOCancelTargetDualComplete : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOCancelTargetDualComplete
            Case ObroVia.IOrder.enuOrderType.BOSource : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOSource
            Case ObroVia.IOrder.enuOrderType.BOStopLoss : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOStopLoss
            Case ObroVia.IOrder.enuOrderType.BOStopLossTgt : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.BOStopLossTgt
            Case ObroVia.IOrder.enuOrderType.[Error] : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.[Error]
            Case ObroVia.IOrder.enuOrderType.LimitOnClose : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.LimitOnClose
            Case ObroVia.IOrder.enuOrderType.LimitOnOpen : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.LimitOnOpen
            Case ObroVia.IOrder.enuOrderType.LimitSpreadCross : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.LimitSpreadCross
            Case ObroVia.IOrder.enuOrderType.MarketOnClose : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.MarketOnClose
            Case ObroVia.IOrder.enuOrderType.MarketOnOpen : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.MarketOnOpen
            Case ObroVia.IOrder.enuOrderType.OTONotOptionGroupDel : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OTONotOptionGroupDel
            Case ObroVia.IOrder.enuOrderType.OTONotOptionGroupSh : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OTONotOptionGroupSh
            Case ObroVia.IOrder.enuOrderType.OptionExecute : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionExecute
            Case ObroVia.IOrder.enuOrderType.SpreadCreateTrailing : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadCreateTrailing
            Case ObroVia.IOrder.enuOrderType.SpreadMarket : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadMarket
            Case ObroVia.IOrder.enuOrderType.SpreadMarketToLimit : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadMarketToLimit
            Case ObroVia.IOrder.enuOrderType.SpreadMidPoint : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.SpreadMidPoint
            Case ObroVia.IOrder.enuOrderType.Stop : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.Stop
            Case ObroVia.IOrder.enuOrderType.StopLimit : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.StopLimit
            Case ObroVia.IOrder.enuOrderType.StopLoss : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.StopLoss
            Case ObroVia.IOrder.enuOrderType.Unknown : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.Unknown
            Case ObroVia.IOrder.enuOrderType.OptionExercise : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionExercise
            Case ObroVia.IOrder.enuOrderType.OptionNakedExecute : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionNakedExecute
            Case ObroVia.IOrder.enuOrderType.OptionNakedExercise : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.OptionNakedExercise
            Case ObroVia.IOrder.enuOrderType.STCCreateStop : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCCreateStop
            Case ObroVia.IOrder.enuOrderType.STCCreateStopLossAndTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCCreateStopLossAndTarget
            Case ObroVia.IOrder.enuOrderType.STCCreateStopLossTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCCreateStopLossTarget
            Case ObroVia.IOrder.enuOrderType.STCDeleteStopLossAndTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCDeleteStopLossAndTarget
            Case ObroVia.IOrder.enuOrderType.STCDeleteStopLossTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCDeleteStopLossTarget
            Case ObroVia.IOrder.enuOrderType.STCModifyStop : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCModifyStop
            Case ObroVia.IOrder.enuOrderType.STCOCAStopLossTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCOCAStopLossTarget
            Case ObroVia.IOrder.enuOrderType.STCTrailing : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.STCTrailing
            Case ObroVia.IOrder.enuOrderType.StopLossTarget : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.StopLossTarget
            Case ObroVia.IOrder.enuOrderType.TrailingStopCloseExecutions : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopCloseExecutions
            Case ObroVia.IOrder.enuOrderType.TrailingStopCloseSharesRemaining : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopCloseSharesRemaining
            Case ObroVia.IOrder.enuOrderType.TrailingStopOpenExecutions : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopOpenExecutions
            Case ObroVia.IOrder.enuOrderType.TrailingStopOpenSharesRemaining : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.TrailingStopOpenSharesRemaining
            Case ObroVia.IOrder.enuOrderType.VenueRouting : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.VenueRouting
            Case Else : oOrderDest.OrderType = NSTradeProcessorInterface.ITradeProcessorOrder.enuOrderType.AtStop
        End Select
        oOrderDest.OrigTraderID = oOrderSource.OrigTraderID
        oOrderDest.Quantity = oOrderSource.Quantity
        oOrderDest.QuantityFilled = oOrderSource.QuantityFilled
        oOrderDest.QuantityRemaining = oOrderSource.QuantityRemaining
        oOrderDest.QuantityInPosition = oOrderSource.QuantityInPosition
        oOrderDest.RemoteID = oOrderSource.RemoteID
        oOrderDest.Replaceable = oOrderSource.Replaceable
        oOrderDest.Route = oOrderSource.Route
        ' Same seven pairings as above, with unknown as the fallback.
        Select Case oOrderSource.TimeInForce
            Case ObroVia.IOrder.enuTimeInForce.Day : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.Day
            Case ObroVia.IOrder.enuTimeInForce.FillOrKill : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.FillOrKill
            Case ObroVia.IOrder.enuTimeInForce.GoodTilCancel : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.GoodTilCancel
            Case ObroVia.IOrder.enuTimeInForce.GoodTilDate : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.GoodTilDate
            Case ObroVia.IOrder.enuTimeInForce.ImmedOrCancel : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.ImmedOrCancel
            Case ObroVia.IOrder.enuTimeInForce.unknown : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.unknown
            Case ObroVia.IOrder.enuTimeInForce.WaitTillMarketOpen : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.WaitTillMarketOpen
            Case Else : oOrderDest.TimeInForce = NSTradeProcessorInterface.ITradeProcessorOrder.enuTimeInForce.unknown
        End Select
        oOrderDest.Token = oOrderSource.Token
        oOrderDest.TraderID = oOrderSource.TraderID
        oOrderDest.Submitted = oOrderSource.Submitted
        ' Percent and Shares map across, and anything else becomes Shares.
        Select Case oOrderSource.VolumeType
            Case ObroVia.IOrder.enuVolumeType.Percent : oOrderDest.VolumeType = NSTradeProcessorInterface.ITradeProcessorOrder.enuVolumeType.Percent
            Case ObroVia.IOrder.enuVolumeType.Shares : oOrderDest.VolumeType = NSTradeProcessorInterface.ITradeProcessorOrder.enuVolumeType.Shares
            Case Else : oOrderDest.VolumeType = NSTradeProcessorInterface.ITradeProcessorOrder.enuVolumeType.Shares
        End Select

        ' Returns a new CTradeProcessorOrder instance built here.
        ConvertOrder = oOrderDest

    End Function


    '======================================================================================================================================================================================
    Friend Sub Add(ByVal oInfo As NSTradeProcessorInterface.ITradeProcessorClientInfo, _
        ByVal oOrder As ObroVia.IOrder, ByVal sTradePlanKey As String)
        ' Queues an order under caller-supplied client identity together with its trade-plan key;
        ' the identity, including its timestamp, is reused as given.
        Dim oEventInfo As CEventInfo

        ' Uses the constructor that copies oInfo, so no local key or timestamp is generated.
        oEventInfo = New CEventInfo(oInfo)
        oEventInfo.sTradePlanKey = sTradePlanKey
        oEventInfo.oOrder = oOrder
        ' Enqueue signals the worker and logs "Queued" with this identity.
        Enqueue(oEventInfo.oInfo, oEventInfo)
    End Sub

    ''' <summary>
    ''' Queues an order under identity built from the local session by the parameterless CEventInfo
    ''' constructor, stamped with the current time. In client mode, that stamp is where the send
    ''' timeout is measured from.
    ''' </summary>
    Friend Sub Add(ByVal oOrder As ObroVia.IOrder, ByVal sTradePlanKey As String)
        ' The constructor reads goSecurity, so the security session must be set up before orders
        ' are added this way.
        Dim oEventInfo As New CEventInfo

        oEventInfo.sTradePlanKey = sTradePlanKey
        oEventInfo.oOrder = oOrder

        Enqueue(oEventInfo.oInfo, oEventInfo)
    End Sub

    ''' <summary>
    ''' Appends under the writer lock, then sets the signal after releasing the lock, so WorkIt
    ''' wakes with the item already in the queue. Logging happens outside the lock, so a slow file
    ''' write does not hold up other queue operations.
    ''' </summary>
    Private Sub Enqueue(ByVal oInfo As NSTradeProcessorInterface.ITradeProcessorClientInfo, _
        ByVal oEvent As CEventInfo)

        moLock.AcquireWriterLock(TIMEOUT)
        Try
            ' Tail of the FIFO: the server path's retries also come back here, behind newer
            ' orders.
            moQueue.Enqueue(oEvent)

        Finally
            moLock.ReleaseWriterLock()
        End Try
        ' Set after every enqueue, even if the event is already set, so a wait that is in progress
        ' or about to start returns at once.
        moSignalEvent.Set()
        ' A LogTP failure here throws to the caller even though the order is already queued.
        LogTP(oEvent.oInfo, oEvent.oOrder, "Queued")
    End Sub

    ''' <summary>
    ''' Removes and returns the head, or returns Nothing when the queue is empty. When this removal
    ''' empties the queue, it resets the signal, so WorkIt's wait blocks until the next Enqueue
    ''' instead of passing straight through.
    ''' </summary>
    Private Function Dequeue() As CEventInfo

        moLock.AcquireWriterLock(TIMEOUT)
        Try
            ' The check and the removal happen under one writer lock, so Queue.Dequeue cannot see
            ' an empty queue and throw.
            If moQueue.Count > 0 Then
                Dequeue = moQueue.Dequeue
                ' With one item left, this removal empties the queue and clears the signal; with
                ' more left, the event stays set for the next pass.
                If moQueue.Count <= 0 Then
                    moSignalEvent.Reset()
                End If
            Else
                ' An empty queue with the event still set is brought back in line here, so
                ' WorkIt's next wait blocks again.
                moSignalEvent.Reset()
                Return Nothing
            End If
        Finally
            moLock.ReleaseWriterLock()
        End Try

    End Function

    ''' <summary>
    ''' Returns the head without removing it, or Nothing when the queue is empty, and resets the
    ''' signal in that case. A reader lock is enough because the queue itself is not changed.
    ''' </summary>
    Private Function Peek() As CEventInfo

        moLock.AcquireReaderLock(TIMEOUT)

        Try
            ' The check and the Peek happen under the same lock, so Queue.Peek cannot throw on an
            ' empty queue.
            If moQueue.Count > 0 Then
                Peek = moQueue.Peek
            Else
                ' An empty queue clears the signal here too, for example after ClearQueue, so the
                ' worker goes back to waiting.
                moSignalEvent.Reset()
                Return Nothing
            End If
        Finally
            moLock.ReleaseReaderLock()
        End Try

    End Function


End Class
