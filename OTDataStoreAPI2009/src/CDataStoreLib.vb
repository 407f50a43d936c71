' Exposes the data store and the shared error module to COM callers through a class whose methods
' each forward a single call. Initialize creates the global goDataStore and Terminate disposes and
' clears it, so Initialize must run before Terminate. Every method uses the same Try pattern. An
' exception filter passes the exception pointers to FilterNativeException before the stack
' unwinds. Only exceptions that the filter accepts are logged, with the native stack text
' appended, and the rest propagate to the caller.
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia.modOTError
Imports BradaTia.modUtility


''' <summary>
''' The two GUIDs give the COM class ID and the interface ID, so COM clients keep binding to the
''' same identities.
''' </summary>
<ComClass("943F4F55-BC08-41F9-A610-BCE04403049C", "34AF81F8-0854-4381-98F9-563A61D05C2D")>
Public Class CDataStoreLib

    Public Sub Initialize()

        Dim sNativeStack As String = String.Empty

        Try

            ' Each call replaces whatever instance the global held before.
            goDataStore = New CDataStoreAPI()
            goDataStore.Initialize()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)

            ' The filter runs while the faulting frame is still live, so the native detail it
            ' writes into sNativeStack is available here and is added after the managed stack
            ' trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)

        End Try

    End Sub

    Public Sub Terminate()

        Dim sNativeStack As String = String.Empty

        Try

            ' If Dispose throws, the next line is skipped and the global keeps its reference to
            ' the object.
            goDataStore.Dispose()
            goDataStore = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)

        End Try

    End Sub


    '////////////////////
    '// ERROR WRAPPERS //
    '////////////////////

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)

        Dim sNativeStack As String = String.Empty

        Try

            ObroVia.modOTError.InitError(sPath, sLogFileName)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean

        Dim sNativeStack As String = String.Empty

        Try

            ' When an accepted exception is logged, the function returns False, the default for
            ' Boolean in VB.
            ErrorOccurred = ObroVia.modOTError.ErrorOccurred()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Function

    Public Sub ResetError()

        Dim sNativeStack As String = String.Empty

        Try

            ObroVia.modOTError.ResetError()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)

        Dim sNativeStack As String = String.Empty

        Try

            ' With True the raised number is -1, and with False it is -2. That number then reaches
            ' LogError through Err.Number, but only if the filter accepts the exception.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), _
                      "CDataStoreLib.TestErrorHandling", "Testing error handling", _
                      Nothing, Nothing)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub
    Public Sub AddFilterException(ByVal sExceptionTypeName As String)

        Dim sNativeStack As String = String.Empty

        Try

            ObroVia.modOTError.AddFilterException(sExceptionTypeName)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub
    ''' <summary>
    ''' This overload also passes an error number along with the exception type name.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)

        Dim sNativeStack As String = String.Empty

        Try

            ObroVia.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try
    End Sub

End Class
