Imports System.Threading

''' <summary>
''' A worker thread of the data feed, started by CThreadPool and stopped by aborting it.
''' </summary>
Public Class CThread

    Private ReadOnly moThread As Thread

    Public Sub New(ByVal sName As String, ByVal sDescription As String, ByVal oStart As ThreadStart, ByVal bBackground As Boolean)
        moThread = New Thread(oStart)
        moThread.Name = If(sName.Length > 0, sName, sDescription)
        moThread.IsBackground = bBackground
    End Sub

    Public ReadOnly Property Thread() As Thread
        Get
            Return moThread
        End Get
    End Property

    ''' <summary>
    ''' Aborts the thread and waits for it to end; from the thread itself it does nothing.
    ''' </summary>
    Public Sub StopThread()
        If moThread Is Thread.CurrentThread Then Exit Sub
        If moThread.IsAlive Then
            moThread.Abort()
            moThread.Join()
        End If
    End Sub

    Public Sub Sleep(ByVal nMilliseconds As Integer)
        Thread.Sleep(nMilliseconds)
    End Sub

End Class

''' <summary>
''' The data feed's running worker threads.
''' </summary>
Public Class CThreadPool

    Private Shared ReadOnly mcolThreads As New List(Of CThread)

    Public Shared Sub AddThread(ByVal oThread As CThread)
        SyncLock mcolThreads
            mcolThreads.Add(oThread)
        End SyncLock
        oThread.Thread.Start()
    End Sub

    Public Shared Sub RemoveThread(ByVal oThread As CThread)
        SyncLock mcolThreads
            mcolThreads.Remove(oThread)
        End SyncLock
    End Sub

End Class
