' Callback for graph added, deleted and changed events, plus a Byte array from GraphData and an
' Integer Tag.
Imports System.Runtime.InteropServices

<Guid("80D283F2-38B9-4F60-9BE6-DAADCDC11126")>
Public Interface IOTGraphNotify
    Sub NotifyGraphAdded(ByVal oGraph As IOTGraph)
    Sub NotifyGraphDeleted(ByVal oGraph As IOTGraph)
    Sub NotifyGraphChanged(ByVal oGraph As IOTGraph)
    Function GraphData() As Byte()

    Property Tag() As Integer


End Interface
