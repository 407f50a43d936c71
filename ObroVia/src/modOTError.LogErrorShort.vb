Option Strict Off
Option Explicit On

Partial Module modOTError

    ''' <summary>
    ''' Logs with the exception's own stack; bShow as in the full form.
    ''' </summary>
    Public Sub LogError(ByVal ex As Exception, ByVal nNumber As Integer, ByVal sDescription As String, ByVal bShow As Boolean)
        LogError(ex, nNumber, sDescription, ex.StackTrace, bShow)
    End Sub

End Module
