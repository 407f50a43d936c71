Option Strict Off
Option Explicit On

''' <summary>
''' Base of the Commitments of Traders data of a commodity that a price series carries.
''' </summary>
Public MustInherit Class CCOTCommodityDataBase
    Implements IOTCOTCommodityData

    Public MustOverride ReadOnly Property Commodity() As String Implements IOTCOTCommodityData.Commodity
    Public MustOverride ReadOnly Property Exchange() As String Implements IOTCOTCommodityData.Exchange
    Public MustOverride ReadOnly Property Description() As String Implements IOTCOTCommodityData.Description

End Class
