Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' This class exposes some public function helping devs
''' to debug applications using Nirvana Broker
''' </summary>
''' <remarks></remarks>
Public Module modNirvanaBroker

#Region "Diagnostic - Error Handling"

    ''' <summary>
    ''' Initializes the Error Logger
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        ' Starts empty so the logged text is defined even when the filter adds no native
        ' details.
        Dim sNativeInfo As String = String.Empty
        ' The When filter runs before the stack unwinds, while Marshal.GetExceptionPointers
        ' can still see the exception. If the filter returns False, the exception passes to
        ' the caller without being logged.
        Try
            ObroVia.modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' Catch has already set Err from ex, so Err.Number and Err.Description describe
            ' this exception.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether an error occurred
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ErrorOccurred() As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' If this call throws and the exception is logged, the function returns False
            ' because its result was never assigned.
            ErrorOccurred = ObroVia.modOTError.ErrorOccurred()
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Resets the ErrorOccurred flag
    ''' </summary>
    ''' <remarks>
    ''' An error occurrence can be reset by a user oif this is
    ''' checked to be sure that an exception was handled and
    ''' this exception is no longer the actual state of the
    ''' component. The errorOccurred flag is then cleared.
    ''' </remarks>
    Public Sub ResetError()
        Dim sNativeInfo As String = String.Empty
        Try
            ObroVia.modOTError.ResetError()
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' add an Exception Type that will be handled as a non fatal error
    ''' </summary>
    ''' <param name="sExceptionTypeName">the name of the System.Exception (not case sensitive)</param>
    ''' <remarks>if only the Exeption-name (without a nr) is added non-fatal oall Exceptions will
    ''' be filtered. This is the default used by OTLibraries.
    ''' </remarks>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        ' Every public method here wraps one ObroVia.modOTError call the same way. A
        ' failure inside the logger is logged instead of thrown, as long as the filter accepts
        ' it.
        Dim sNativeInfo As String = String.Empty
        Try
            ObroVia.modOTError.AddFilterException(sExceptionTypeName)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' add an Exception Type that will be handled as a Non-Fatal-Error
    ''' </summary>
    ''' <param name="sExceptionTypeName">the name of the System.Exception (not case sensitive)</param>
    ''' <param name="nErrorNr">the number used for his type of exception</param>
    ''' <remarks></remarks>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Dim sNativeInfo As String = String.Empty
        Try
            ObroVia.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

#End Region

End Module
