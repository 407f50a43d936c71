Option Strict Off
Option Explicit On

Imports System.Threading

''' <summary>
''' A lock with a timeout. With a name it is a system-wide mutex shared by processes; with an
''' empty name it holds within this process. sDescription names it in the timeout error.
''' </summary>
Public Class CNSLock

    Private ReadOnly moMutex As Mutex
    Private ReadOnly msDescription As String
    Private ReadOnly mnTimeOut As Integer

    Public Sub New(ByVal sName As String, ByVal sDescription As String, ByVal nTimeOut As Integer)
        moMutex = If(sName.Length > 0, New Mutex(False, sName), New Mutex(False))
        msDescription = sDescription
        mnTimeOut = nTimeOut
    End Sub

    ''' <summary>
    ''' Waits up to the timeout (milliseconds) for the lock, then raises an ApplicationException.
    ''' </summary>
    Public Sub AcquireWriterLock()
        Try
            If Not moMutex.WaitOne(mnTimeOut) Then Throw New ApplicationException("Timed out waiting for the lock: " & msDescription)
        Catch ex As AbandonedMutexException
            ' The holder ended without releasing it: the lock is now ours.
        End Try
    End Sub

    Public Sub ReleaseWriterLock()
        moMutex.ReleaseMutex()
    End Sub

End Class
