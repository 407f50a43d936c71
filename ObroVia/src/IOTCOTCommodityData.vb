' Read-only commodity, exchange and description text, which IOTDP.Initialize receives as its
' oCOTCmdtyData argument.
Imports System.Runtime.InteropServices

<Guid("61A4F781-10FC-49F7-99B1-659FDEA21852")>
Public Interface IOTCOTCommodityData
    ReadOnly Property Commodity() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property Description() As String

End Interface
