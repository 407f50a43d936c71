Option Strict Off
Option Explicit On

''' <summary>
''' The status of the process the program runs (goProcess): the text of its current step, and a
''' message pump for code that waits on a result while the program stays responsive.
''' </summary>
Public Class CProcessStatus

    Public Overridable Property ProcessMajor As String = ""

    ''' <summary>
    ''' Lets the program handle its pending messages, and so the completions posted to it.
    ''' </summary>
    Public Sub DoEvents(ByVal bSafe As Boolean)
        Application.DoEvents()
    End Sub

End Class
