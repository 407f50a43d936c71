' Callback contract through which a named listener receives a fulcrum in FulcrumFired.
Imports System.Runtime.InteropServices

<Guid("D4079321-B6E6-4302-81EA-1C8C10359365")> _
Public Interface IFulcrumNotify

    ReadOnly Property Name() As String
    Sub FulcrumFired(ByVal oFulcrum As IFulcrum)

End Interface
