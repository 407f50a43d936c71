Imports System.Runtime.InteropServices
Imports ObroVia.modOTError


''' <summary>
''' Helper module
''' </summary>
Public Module modBrokerageUI

    ''' <summary>
    ''' Forwards log setup to the common error library. An exception the filter rejects is not
    ''' caught here and reaches the caller unlogged.
    ''' </summary>
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)

        ' Empty default, so the logged text still has a value if the filter does not fill it.
        Dim sNativeStack As String = String.Empty

        ' We can't add a filter from within this method
        ' because the filter will change with each Call (of this initerror() method)
        ' Instead, we'll add a filter from each sub and func in this project

        Try
            ' Marshal.GetExceptionPointers is read in the When filter because it only holds
            ' data while the exception is being dispatched, before the stack unwinds; in the
            ' Catch body the native context is gone.
            ObroVia.modOTError.InitError(sPath, sLogFileName)
            '**********************************************************************************
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            ' Exceptions are normally assumed to be unexpected program errors 
            ' or failures which must be logged.
            ' However, users sometimes try to use the program incorrectly, in 
            ' which case this is an expected exception.  Calling logError should 
            ' only be called where the exception was unexpected, not for
            ' user input errors.
            '
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    Public Function ErrorOccurred() As Boolean

        Dim sNativeStack As String = String.Empty
        ' Stays False unless the library call returns normally.
        Dim lRetVal As Boolean

        ' We can't add a filter from within this method
        ' because the filter will change with each Call (of this initerror() method)
        ' Instead, we'll add a filter from each sub and func in this project

        Try
            ' If this call throws and the filter accepts it, the error is logged and False is
            ' returned, so False can mean either no error or a failed check.
            lRetVal = ObroVia.modOTError.ErrorOccurred()
            '**********************************************************************************
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            ' Exceptions are normally assumed to be unexpected program errors 
            ' or failures which must be logged.
            ' However, users sometimes try to use the program incorrectly, in 
            ' which case this is an expected exception.  Calling logError should 
            ' only be called where the exception was unexpected, not for
            ' user input errors.
            '
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

        Return lRetVal

    End Function

    ''' <summary>
    ''' Registers an exception type name with the common error library; failures are handled as
    ''' in InitError.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String)

        Dim sNativeStack As String = String.Empty

        ' We can't add a filter from within this method
        ' because the filter will change with each Call (of this initerror() method)
        ' Instead, we'll add a filter from each sub and func in this project

        Try
            ObroVia.modOTError.AddFilterException(sExceptionTypeName)
            '**********************************************************************************
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            ' Exceptions are normally assumed to be unexpected program errors 
            ' or failures which must be logged.
            ' However, users sometimes try to use the program incorrectly, in 
            ' which case this is an expected exception.  Calling logError should 
            ' only be called where the exception was unexpected, not for
            ' user input errors.
            '
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the one-argument overload, but also passes an error number to the library.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)

        Dim sNativeStack As String = String.Empty

        ' We can't add a filter from within this method
        ' because the filter will change with each Call (of this initerror() method)
        ' Instead, we'll add a filter from each sub and func in this project

        Try
            ObroVia.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
            '**********************************************************************************
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            ' Exceptions are normally assumed to be unexpected program errors 
            ' or failures which must be logged.
            ' However, users sometimes try to use the program incorrectly, in 
            ' which case this is an expected exception.  Calling logError should 
            ' only be called where the exception was unexpected, not for
            ' user input errors.
            '
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, False)
        End Try

    End Sub

End Module
