Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Takes the program's notifications (signals, alerts, orders, broker, positions) and queues each
''' as a call of the scripts' method of the same name (e.g. OrderExecuted(oOrder)).
''' </summary>
Friend Class CNotify
    Implements INSAnalyzeNotify, IAlertNotify, IOrderEventsNotify, IBrokerEventsNotify, IPositionEventsNotify

    ''' <summary>
    ''' Supplied by the caller and not created here. Both Unsubscribe methods empty this queue
    ''' through Clear, which also drops any calls that other code added to the same queue.
    ''' </summary>
    Private moQueue As CScriptQueue
    ''' <summary>
    ''' Starts True, so notifications are queued from construction on. Only UnsubscribeEvents lowers
    ''' it and nothing here raises it again, so an unsubscribed instance stays silent.
    ''' </summary>
    Private mbSubscribed As Boolean = True

    ''' <summary>
    ''' Starts no thread. The queue starts its runner on its first Add, so script work begins with
    ''' the first notification, not with construction.
    ''' </summary>
    Friend Sub New(ByVal oQueue As CScriptQueue)
        moQueue = oQueue
    End Sub

    ''' <summary>
    ''' Stops queuing notifications and drops those not yet run.
    ''' </summary>
    Friend Sub UnsubscribeEvents()
        ' Lowered before the queue is emptied, so a notification arriving after this point is not
        ' queued behind the Clear.
        mbSubscribed = False
        ' Removes only calls the runner thread has not yet taken. A script call that is already
        ' running finishes.
        moQueue.Clear()
    End Sub

    ''' <summary>
    ''' Drops the notifications not yet run, whose program objects are going away.
    ''' </summary>
    Friend Sub UnsubscribeSignalEvents()
        ' Leaves mbSubscribed as it is, so notifications keep being queued after this and only the
        ' pending ones are dropped.
        moQueue.Clear()
    End Sub

    ''' <summary>
    ''' The ParamArray gathers the arguments, in call order, into the array that is later passed to
    ''' each script's method named sMethod. A script's handler must therefore take the same number
    ''' of parameters in the same order. The name string must match the script's method, since the
    ''' queue calls a script only when goIDE reports a method of that name.
    ''' </summary>
    Private Sub Forward(ByVal sMethod As String, ByVal ParamArray aoArguments() As Object)
        ' While unsubscribed, the notification is discarded without error. Otherwise this returns
        ' at once, because the queue runs calls on its own thread.
        If mbSubscribed Then moQueue.Add(sMethod, aoArguments)
    End Sub

    ''' <summary>
    ''' One fixed name answers for all five notification interfaces.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements INSAnalyzeNotify.Name, IAlertNotify.Name, IOrderEventsNotify.Name, IBrokerEventsNotify.Name, IPositionEventsNotify.Name
        Get
            Return "OmniPilot"
        End Get
    End Property

    ''' <summary>
    ''' Fourteen values, passed on in their declared order.
    ''' </summary>
    Public Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer) Implements INSAnalyzeNotify.NotifyVote
        Forward("NotifyVote", sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, sProfile, sStrategy, nCurrentSignal, nCurrentAdv, nPreviousSignal, nPreviousAdv, nCurrentSignalOP, nPreviousSignalOP)
    End Sub

    ''' <summary>
    ''' The array object itself goes into the queue, not a copy. The script reads it later on the
    ''' queue's thread, so it sees the array's contents as they are at that time.
    ''' </summary>
    Public Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
        Forward("NotifyPattern", sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, sProfile, tPatternInfo)
    End Sub

    Public Sub AlertFired(ByVal oAlert As IAlert) Implements IAlertNotify.AlertFired
        Forward("AlertFired", oAlert)
    End Sub

    Public Sub OrderSubmitted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderSubmitted
        Forward("OrderSubmitted", oOrder)
    End Sub

    Public Sub OrderAcknowledged(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderAcknowledged
        Forward("OrderAcknowledged", oOrder)
    End Sub

    Public Sub OrderExecuted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderExecuted
        Forward("OrderExecuted", oOrder)
    End Sub

    Public Sub OrderReplacePlaced(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderReplacePlaced
        Forward("OrderReplacePlaced", oOrder)
    End Sub

    Public Sub OrderReplaceRejected(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderReplaceRejected
        Forward("OrderReplaceRejected", oOrder)
    End Sub

    Public Sub OrderRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderRemoved
        Forward("OrderRemoved", oOrder)
    End Sub

    ''' <summary>
    ''' Two arguments, so a script's handler for this one takes the order and then the error text.
    ''' </summary>
    Public Sub OrderSubmissionError(ByVal oOrder As IOrder, ByVal sError As String) Implements IOrderEventsNotify.OrderSubmissionError
        Forward("OrderSubmissionError", oOrder, sError)
    End Sub

    Public Sub OrderHistoryAdded(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryAdded
        Forward("OrderHistoryAdded", oOrder)
    End Sub

    Public Sub OrderHistoryRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryRemoved
        Forward("OrderHistoryRemoved", oOrder)
    End Sub

    ''' <summary>
    ''' The broker name and whether the logon succeeded are queued as given. A failed logon is
    ''' forwarded just like a successful one.
    ''' </summary>
    Public Sub OnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean) Implements IBrokerEventsNotify.OnLogon
        Forward("OnLogon", sBroker, bSucceeded)
    End Sub

    Public Sub OnConnect(ByVal sBroker As String) Implements IBrokerEventsNotify.OnConnect
        Forward("OnConnect", sBroker)
    End Sub

    Public Sub OnDisconnect(ByVal sBroker As String) Implements IBrokerEventsNotify.OnDisconnect
        Forward("OnDisconnect", sBroker)
    End Sub

    Public Sub QuotesOnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean) Implements IBrokerEventsNotify.QuotesOnLogon
        Forward("QuotesOnLogon", sBroker, bSucceeded)
    End Sub

    Public Sub QuotesOnConnect(ByVal sBroker As String) Implements IBrokerEventsNotify.QuotesOnConnect
        Forward("QuotesOnConnect", sBroker)
    End Sub

    Public Sub QuotesOnDisconnect(ByVal sBroker As String) Implements IBrokerEventsNotify.QuotesOnDisconnect
        Forward("QuotesOnDisconnect", sBroker)
    End Sub

    ''' <summary>
    ''' Like every forwarded object, the position is read by the script when its queued call runs,
    ''' which can be after this method has returned.
    ''' </summary>
    Public Sub PositionAdded(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionAdded
        Forward("PositionAdded", oPosition)
    End Sub

    Public Sub PositionRemoved(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionRemoved
        Forward("PositionRemoved", oPosition)
    End Sub

    Public Sub PositionUpdated(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionUpdated
        Forward("PositionUpdated", oPosition)
    End Sub

    Public Sub PositionHistoryAdded(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionHistoryAdded
        Forward("PositionHistoryAdded", oPosition)
    End Sub

    Public Sub PositionHistoryRemoved(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionHistoryRemoved
        Forward("PositionHistoryRemoved", oPosition)
    End Sub

    Public Sub PositionHistoryUpdated(ByVal oPosition As IPosition) Implements IPositionEventsNotify.PositionHistoryUpdated
        Forward("PositionHistoryUpdated", oPosition)
    End Sub

End Class
