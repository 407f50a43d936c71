' Callback contract for account events. Each callback receives the affected account, and Name
' labels the listener.
Imports System.Runtime.InteropServices

<Guid("1E9F21FF-7BEC-4D3F-8FA2-2E4D8CCDFB01")> _
Public Interface IAccountEventsNotify

    Sub AccountAdded(ByVal oAccount As IAccount)
    Sub AccountRemoved(ByVal oAccount As IAccount)
    Sub AccountUpdated(ByVal oAccount As IAccount)
    Sub AccountChanged(ByVal oAccount As IAccount)
    Sub AccountDefaultChanged(ByVal oAccount As IAccount)
    ReadOnly Property Name As String

End Interface
