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

    ''' <summary>
    ''' Number of weekly reports held; the arrays below have one entry per report.
    ''' </summary>
    Public MustOverride ReadOnly Property NumRec() As Integer
    Public MustOverride Function ArrDate() As Date()
    ''' <summary>
    ''' Long and short positions of one trader group: 0 commercials, 1 non-commercials, 2
    ''' non-reportable.
    ''' </summary>
    Public MustOverride Function ArrLong(ByVal nGroup As Integer) As Single()
    Public MustOverride Function ArrShort(ByVal nGroup As Integer) As Single()

End Class
