Option Strict Off
Option Explicit On

' Stand-in for the WSE 3.0 policy types (see WebServicesClientProtocol.vb).

Namespace Design

    ''' <summary>
    ''' What a filter is made for.
    ''' </summary>
    Public Class FilterCreationContext
    End Class

    ''' <summary>
    ''' One requirement of a policy: it gives the filters that carry it out on the client's messages.
    ''' </summary>
    Public MustInherit Class PolicyAssertion
        Public MustOverride Function CreateClientOutputFilter(ByVal oContext As FilterCreationContext) As SoapFilter
        Public MustOverride Function CreateClientInputFilter(ByVal oContext As FilterCreationContext) As SoapFilter
    End Class

    ''' <summary>
    ''' A security requirement, for the service's and the client's actors (the default actor when empty).
    ''' </summary>
    Public MustInherit Class SecurityPolicyAssertion
        Inherits PolicyAssertion
        Public Property ServiceActor As String = ""
        Public Property ClientActor As String = ""
    End Class

    ''' <summary>
    ''' The assertions that a client's messages go through, in order.
    ''' </summary>
    Public Class Policy
        Public ReadOnly Assertions As New List(Of PolicyAssertion)
    End Class

End Namespace
