' COM-visible wrapper that forwards error-module calls to modOTError and reports any exception
' through LogError. Each method runs its call in a Try whose catch is guarded by
' FilterNativeException, which is given the native exception pointers. Any text it leaves in
' strAdditionalInfo is added after the managed stack trace.
Option Strict Off

Imports System.Runtime.InteropServices
Imports ObroVia
Imports ObroVia.modOTError

''' <summary>
''' The two GUIDs are the COM class ID and interface ID used at registration.
''' </summary>
<ComClass("D3B1DF31-C9A2-465D-A765-7C1042815F4E", _
              "07214407-652F-4C62-851E-EA5838E8436F")> _
Public Class CPatternsLib
  Public Sub InitError(ByVal sPath As String, _
                       ByVal sLogFileName As String)
    Dim strAdditionalInfo As String = String.Empty

    Try
      modOTError.InitError(sPath, sLogFileName)
    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, strAdditionalInfo)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAdditionalInfo, False)
    End Try
  End Sub

  Public Function ErrorOccurred() As Boolean
    Dim strAdditionalInfo As String = String.Empty

    Try
      ' If an exception is caught, ErrorOccurred is never assigned and returns False.
      ErrorOccurred = modOTError.ErrorOccurred()
    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, strAdditionalInfo)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAdditionalInfo, False)
    End Try
  End Function

  Public Sub ResetError()
    Dim strAdditionalInfo As String = String.Empty

    Try
      modOTError.ResetError()
    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, strAdditionalInfo)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAdditionalInfo, False)
    End Try
  End Sub

  Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
    Dim strAdditionalInfo As String = String.Empty

    Try
      ' IIf yields -1 when bErrorHasBeenSolved is True, otherwise -2; passing False raises error
      ' -2, which then goes through the same filter and LogError path.
      Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CPatternsLib.TestErrorHandling", "Testing error handling")
    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, strAdditionalInfo)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAdditionalInfo, False)
    End Try
  End Sub
End Class
