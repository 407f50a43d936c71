' Declares a name-keyed set of broker clients with add, remove, contains and clear operations. A
' writable default property and a Clients array give access to the members.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("9D3D3780-DF3C-4A3E-94A2-E63B39DDA4E7")> _
Public Interface IBrokerClientCollection

#Region "Methods"

    Sub ClearClients()
    Sub RemoveClient(ByVal sBrokerName As String)
    Function ContainsClient(ByVal sBrokerName As String) As Boolean
    Sub AddClient(ByVal sBrokerName As String, _
                         ByVal oBrokerClient As IBrokerClient)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Being Default lets callers write oClients("name"), and it is writable as well as readable.
    ''' </summary>
    Default Property Client(ByVal sBrokerName As String) As IBrokerClient
    ReadOnly Property Clients() As IBrokerClient()
    ReadOnly Property NumClients As Integer

#End Region

End Interface
