Option Strict Off
Option Explicit On

Imports BradaTia
Imports ObroVia
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' Each public entry point forwards to the modOTError routine of the same name, inside the same
''' catch pattern.
''' </summary>
Public Module modMBTrading

    Friend Const HOSTVER_SDK_ID As Integer = 1027

    ''' <summary>
    ''' Exceptions reach the Catch only when the filter returns True; otherwise they propagate to
    ''' the caller unhandled.
    ''' </summary>
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Const PROCNAME As String = "InitError"
        ' Starts empty so that the log message still builds if the filter leaves the native stack
        ' text unset.
        Dim sStack As String = String.Empty
        Dim sMsg As String
        Try

            Call modOTError.InitError(sPath, sLogFileName)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sStack)
            ' The message is laid out as the managed stack trace, then a labelled section holding
            ' the native stack text that the filter wrote into sStack.
            sMsg = ex.StackTrace & NEW_LINE2 & "NATIVE EXCEPTION INFO/STACK:" & NEW_LINE & sStack
            ' Entering the Catch sets Err.Number and Err.Description from the caught exception, so
            ' they match ex.
            Call modOTError.LogError(ex, Err.Number, Err.Description, sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Shares InitError's catch pattern, so a filtered exception is logged rather than raised to
    ''' the caller.
    ''' </summary>
    Public Function ErrorOccurred() As Boolean
        Const PROCNAME As String = "ErrorOccurred"
        Dim sStack As String = String.Empty
        Dim sMsg As String
        Try

            ' If this call throws and the exception is caught, the function returns the default
            ' False.
            ErrorOccurred = modOTError.ErrorOccurred

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sStack)
            sMsg = ex.StackTrace & NEW_LINE2 & "NATIVE EXCEPTION INFO/STACK:" & NEW_LINE & sStack
            Call modOTError.LogError(ex, Err.Number, Err.Description, sMsg, False)
        End Try
    End Function

    ''' <summary>
    ''' Forwards with no arguments; a failure is logged, not raised.
    ''' </summary>
    Public Sub ResetError()
        Const PROCNAME As String = "ResetError"
        Dim sStack As String = String.Empty
        Dim sMsg As String
        Try

            Call modOTError.ResetError()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sStack)
            sMsg = ex.StackTrace & NEW_LINE2 & "NATIVE EXCEPTION INFO/STACK:" & NEW_LINE & sStack
            Call modOTError.LogError(ex, Err.Number, Err.Description, sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' The type name is passed through unchanged; this wrapper does no validation or duplicate
    ''' check.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        Const PROCNAME As String = "AddFilterException"
        Dim sStack As String = String.Empty
        Dim sMsg As String
        Try

            Call modOTError.AddFilterException(sExceptionTypeName)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sStack)
            sMsg = ex.StackTrace & NEW_LINE2 & "NATIVE EXCEPTION INFO/STACK:" & NEW_LINE & sStack
            Call modOTError.LogError(ex, Err.Number, Err.Description, sMsg, False)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the one-argument overload, with an error number passed through.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Const PROCNAME As String = "AddFilterException"
        Dim sStack As String = String.Empty
        Dim sMsg As String
        Try

            ' Both arguments are forwarded as given, and a filtered failure ends in the same log
            ' call as the other overload.
            Call modOTError.AddFilterException(sExceptionTypeName, nErrorNr)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sStack)
            sMsg = ex.StackTrace & NEW_LINE2 & "NATIVE EXCEPTION INFO/STACK:" & NEW_LINE & sStack
            Call modOTError.LogError(ex, Err.Number, Err.Description, sMsg, False)
        End Try
    End Sub

End Module
