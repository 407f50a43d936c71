' Exposes the shared error module to COM clients through a class whose methods forward to
' `modOTError`. Each call sits in a `Try` whose `When` filter passes the native exception pointers
' to `FilterNativeException`, which may fill `sMessage`. Only exceptions the filter accepts are
' logged, with that native text appended to the stack trace. Other exceptions propagate to the
' caller. Callers are expected to call `InitError` before the other methods.
Option Strict On
Option Explicit On

Imports ObroVia
Imports ObroVia.modOTError

''' <summary>
''' These GUIDs fix the COM class and interface identities, so existing COM clients depend on them
''' staying the same.
''' </summary>
<ComClass("AD668FA4-110B-496A-A18F-9DDFBAD1F430", "54F7029E-9BFC-409E-BA92-D752A1710A1F")> _
Public Class CPatternsLib

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)

        Dim sMessage As String = String.Empty

        Try

            modOTError.InitError(sPath, sLogFileName)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)

            ' The `False` argument is passed the same way by every wrapper in this class.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, False)

        End Try

    End Sub

    Public Function ErrorOccurred() As Boolean

        Dim sMessage As String = String.Empty

        Try

            ' The result is assigned to the function name, so a logged exception leaves the
            ' default `False`.
            ErrorOccurred = modOTError.ErrorOccurred()

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)

            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, False)

        End Try

    End Function

    Public Sub ResetError()

        Dim sMessage As String = String.Empty

        Try

            modOTError.ResetError()

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)

            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, False)

        End Try

    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)

        Dim sMessage As String = String.Empty

        Try

            ' `IIf` returns `Object`, hence `CInt`: `True` raises error -1 and `False` raises -2,
            ' so the log shows which case was tested.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CPatternsLib.TestErrorHandling", "Testing error handling", Nothing, Nothing)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sMessage)

            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMessage, False)

        End Try

    End Sub

End Class
