Option Strict Off
Option Explicit On

''' <summary>
''' The process library's state that the program shows (goProcess, set by the start): the text of
''' the work in hand.
''' </summary>
<ComClass(CProcessLibClassID, CProcessLibInterfaceID)> _
Public Class CProcessLib
    Inherits CProcessStatus

    ''' <summary>
    ''' Raised when the text of the work in hand changes, for the window that shows it.
    ''' </summary>
    Public Event ProcessChanged(ByVal sText As String)

    Public Overrides Property ProcessMajor() As String
        Get
            Return MyBase.ProcessMajor
        End Get
        Set(ByVal sValue As String)
            MyBase.ProcessMajor = sValue
            RaiseEvent ProcessChanged(sValue)
        End Set
    End Property

End Class
