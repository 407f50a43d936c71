Option Strict Off
Option Explicit On

' SCRATCH (branch h5c only): the members of the price series and of its COT data that the
' calculations (CCalculationsBase and OTIndi2009.CCalc_*) read. The members carry CDP's own
' signatures (CDP overrides them). Drop this file once CNSDPBase and CCOTCommodityDataBase
' declare them.

Partial Public MustInherit Class CNSDPBase
    Public MustOverride ReadOnly Property NumRec() As Integer
    Public MustOverride Function ArrHigh() As Single()
    Public MustOverride Function ArrLow() As Single()
    Public MustOverride Function ArrClose() As Single()
    Public MustOverride Function ArrDate() As Date()
    Public MustOverride Property ProfitData() As IProfitData
    Public MustOverride Function COTCmdtyData() As CCOTCommodityDataBase
End Class

''' <summary>
''' The COT reports of one commodity, oldest first.
''' </summary>
Partial Public MustInherit Class CCOTCommodityDataBase
    Public MustOverride ReadOnly Property NumRec() As Integer
    ''' <summary>
    ''' Report dates.
    ''' </summary>
    Public MustOverride Function ArrDate() As Date()
    ''' <summary>
    ''' Long and short positions of a trader group: 0 commercials, 1 non-commercials, 2 non-reportable.
    ''' </summary>
    Public MustOverride Function ArrLong(ByVal nGroup As Integer) As Single()
    Public MustOverride Function ArrShort(ByVal nGroup As Integer) As Single()
End Class
