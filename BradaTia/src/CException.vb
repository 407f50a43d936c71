Option Strict Off
Option Explicit On

''' <summary>
''' An error the program raises itself, with a message for the user.
''' </summary>
Public Class CException
    Inherits Exception

    Public Sub New(ByVal sMessage As String)
        MyBase.New(sMessage)
    End Sub

End Class
