' Exposes the ObroVia.modOTError routines through a class instance, each public method forwarding
' its arguments to the module member of the same name. Every call is guarded by a When filter that
' passes the native exception pointers and sNativeInfo to FilterNativeException. When the filter
' returns True, the exception is caught and logged with its stack trace and the native info text.
' Otherwise it propagates to the caller.
Option Strict On
Option Explicit On

Public Class COmniPilotLanguageLib

#Region "commodity interface"

    ''' <summary>
    ''' Marked non-CLS-compliant because identifiers starting with an underscore break CLS naming
    ''' rules.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub _InitError(ByVal sPath As String, ByVal sLogFileName As String)
        ' native exception filter of the ObroVia.modOTError module
        Dim sNativeInfo As String = String.Empty
        ' The When filter runs before the stack unwinds, so GetExceptionPointers still describes
        ' the exception in flight.
        Try
            ObroVia.modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When (ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo))
            ' The log text is the managed stack trace, a blank line, a header, then whatever
            ' native info the filter produced.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

    <CLSCompliant(False)> _
    Public Function _ErrorOccurred() As Boolean
        ' native exception filter of the ObroVia.modOTError module
        Dim sNativeInfo As String = String.Empty
        Try
            Return ObroVia.modOTError.ErrorOccurred()
        Catch ex As Exception When (ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo))
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
        ' Reached only after a filtered exception has been logged, and reports that no error
        ' occurred.
        Return False
    End Function

    <CLSCompliant(False)> _
    Public Sub _AddFilterException(ByVal sExceptionTypeName As String)
        ' native exception filter of the ObroVia.modOTError module
        Dim sNativeInfo As String = String.Empty
        Try
            ObroVia.modOTError.AddFilterException(sExceptionTypeName)
        Catch ex As Exception When (ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo))
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' This overload also passes an error number along with the type name.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub _AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        ' native exception filter of the ObroVia.modOTError module
        Dim sNativeInfo As String = String.Empty
        Try
            ObroVia.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch ex As Exception When (ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo))
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

#End Region


End Class
