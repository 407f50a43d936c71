Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' The error log that every part writes to. InitError names the file; LogError appends an entry.
''' </summary>
Public Module modOTError

    Private msLogFile As String = Path.Combine(Path.GetTempPath(), "OT.log")
    Private mbErrorOccurred As Boolean
    Private ReadOnly mcolFilters As New List(Of KeyValuePair(Of String, Integer))
    Private ReadOnly moLock As New Object

    ''' <summary>
    ''' Sets the folder and file name of the error log.
    ''' </summary>
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        SyncLock moLock
            msLogFile = Path.Combine(sPath, sLogFileName)
        End SyncLock
    End Sub

    ''' <summary>
    ''' True when an error was logged since the last ResetError.
    ''' </summary>
    Public Function ErrorOccurred() As Boolean
        Return mbErrorOccurred
    End Function

    Public Sub ResetError()
        mbErrorOccurred = False
    End Sub

    ''' <summary>
    ''' Names an exception type (by its name or full name) that is not to be logged; with nErrorNr,
    ''' only that error number of the type.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, Optional ByVal nErrorNr As Integer = 0)
        SyncLock moLock
            mcolFilters.Add(New KeyValuePair(Of String, Integer)(sExceptionTypeName, nErrorNr))
        End SyncLock
    End Sub

    Private Function IsFiltered(ByVal ex As Exception, ByVal nNumber As Integer) As Boolean
        If ex Is Nothing Then Return False
        SyncLock moLock
            For Each oFilter As KeyValuePair(Of String, Integer) In mcolFilters
                If (String.Equals(oFilter.Key, ex.GetType().Name, StringComparison.OrdinalIgnoreCase) OrElse _
                    String.Equals(oFilter.Key, ex.GetType().FullName, StringComparison.OrdinalIgnoreCase)) AndAlso _
                   (oFilter.Value = 0 OrElse oFilter.Value = nNumber) Then Return True
            Next
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' The filter of the program's Catch blocks. It is called while the faulting frame still exists;
    ''' sInfo gets what can be said of a native fault. True lets the handler catch and log the error.
    ''' </summary>
    Public Function FilterNativeException(ByVal pExceptionPointers As IntPtr, ByRef sInfo As String) As Boolean
        If pExceptionPointers = IntPtr.Zero Then
            sInfo = "(no native exception information)"
        Else
            sInfo = "Exception pointers at 0x" & pExceptionPointers.ToString("X")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends an entry to the error log and, when bShow is True, tells the user (unless the
    ''' program is being tested automatically).
    ''' </summary>
    Public Sub LogError(ByVal ex As Exception, ByVal nNumber As Integer, ByVal sDescription As String, ByVal sStack As String, Optional ByVal bShow As Boolean = False)
        If IsFiltered(ex, nNumber) Then Exit Sub
        mbErrorOccurred = True
        WriteEntry(String.Format("Error {0}: {1}{2}{3}", nNumber, sDescription, vbNewLine, sStack))
        If bShow AndAlso Not gbAutoTesting Then
            MsgBox(TL("An error occurred:\n%1", sDescription), MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Logs an exception with its own number, message and stack. It shows nothing, whatever the
    ''' callers' Boolean: telling the user is CheckException's, as its bDisplay says.
    ''' </summary>
    Public Sub LogException(ByVal ex As Exception, Optional ByVal bDisplay As Boolean = False)
        LogError(ex, Err.Number, ex.Message, ex.StackTrace)
    End Sub

    ''' <summary>
    ''' Ends the handling of an exception the caller has logged: with bGenerateRunTimeErrors it is
    ''' thrown on to the caller, else the user is told (titled sTitle) when bDisplay is True, unless
    ''' the program is being tested automatically.
    ''' </summary>
    Public Sub CheckException(ByVal ex As Exception, ByVal bDisplay As Boolean, ByVal bGenerateRunTimeErrors As Boolean, ByVal sTitle As String)
        If bGenerateRunTimeErrors Then Throw ex
        If bDisplay AndAlso Not gbAutoTesting Then
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, sTitle)
        End If
    End Sub

    ''' <summary>
    ''' Writes a message to the log; with arguments, sMessage is a String.Format pattern.
    ''' </summary>
    Public Sub Log(ByVal sMessage As String, ByVal ParamArray aoArgs() As Object)
        If aoArgs IsNot Nothing AndAlso aoArgs.Length > 0 Then sMessage = String.Format(sMessage, aoArgs)
        WriteEntry(sMessage)
    End Sub

    Private Sub WriteEntry(ByVal sText As String)
        Try
            SyncLock moLock
                File.AppendAllText(msLogFile, String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}{2}", Now, sText, vbNewLine))
            End SyncLock
        Catch exIO As IOException
        Catch exAccess As UnauthorizedAccessException
        End Try
    End Sub

End Module
