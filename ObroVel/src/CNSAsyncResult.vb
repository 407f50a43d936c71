Imports System.Threading

''' <summary>
''' The pending result of a background request of the data feed: its state, callback, completion and
''' the exception it ended with.
''' </summary>
Public Class CNSAsyncResult
    Implements IAsyncResult

    Private ReadOnly moState As Object
    Private ReadOnly moCallback As AsyncCallback
    Private ReadOnly moDone As New ManualResetEvent(False)

    Public Property Exception() As Exception

    Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback)
        moState = oState
        moCallback = oCallback
    End Sub

    ''' <summary>
    ''' Throws the exception the request ended with, if any.
    ''' </summary>
    Public Sub CheckForError()
        If Exception IsNot Nothing Then Throw Exception
    End Sub

    Public Sub InvokeCallback()
        If moCallback IsNot Nothing Then moCallback(Me)
    End Sub

    Public Sub SignalCompletion()
        moDone.Set()
    End Sub

    Public ReadOnly Property AsyncState() As Object Implements IAsyncResult.AsyncState
        Get
            Return moState
        End Get
    End Property

    Public ReadOnly Property AsyncWaitHandle() As WaitHandle Implements IAsyncResult.AsyncWaitHandle
        Get
            Return moDone
        End Get
    End Property

    Public ReadOnly Property CompletedSynchronously() As Boolean Implements IAsyncResult.CompletedSynchronously
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsCompleted() As Boolean Implements IAsyncResult.IsCompleted
        Get
            Return moDone.WaitOne(0)
        End Get
    End Property

End Class
