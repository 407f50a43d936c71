Option Strict Off
Option Explicit On

''' <summary>
''' The process library's state that the program shows (goProcess): the text of the work in hand.
''' </summary>
<ComClass(CProcessLibClassID, CProcessLibInterfaceID)> _
Public Class CProcessLib

    ''' <summary>
    ''' Raised when the text of the work in hand changes, for the window that shows it.
    ''' </summary>
    Public Event ProcessChanged(ByVal sText As String)

    Private msProcessMajor As String = ""

    Public Property ProcessMajor() As String
        Get
            Return msProcessMajor
        End Get
        Set(ByVal sValue As String)
            msProcessMajor = sValue
            RaiseEvent ProcessChanged(sValue)
        End Set
    End Property

End Class
