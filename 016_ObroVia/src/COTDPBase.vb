Option Strict Off
Option Explicit On

' The members of CNSDPBase that BradaTia (CStrategyBlockUtils) calls; the rest of the class is in
' CNSDPBase.vb.
Partial Public MustInherit Class CNSDPBase

    Public MustOverride ReadOnly Property NumRec() As Integer
    Public MustOverride ReadOnly Property Symbol() As String
    Public MustOverride ReadOnly Property Country() As String
    Public MustOverride ReadOnly Property Exchange() As String
    Public MustOverride ReadOnly Property SymbolType() As enuSymbolType
    Public MustOverride ReadOnly Property Periodicity() As enuPeriodicity
    Public MustOverride ReadOnly Property Compression() As Short
    ''' <summary>
    ''' The record of the bar at dDate, or a negative number when there is none.
    ''' </summary>
    Public MustOverride Function FindRecordByDate(ByVal dDate As Date) As Integer
    ''' <summary>
    ''' The same symbol's data in another periodicity and compression.
    ''' </summary>
    Public MustOverride Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
    ''' <summary>
    ''' Another symbol's data in the given periodicity and compression.
    ''' </summary>
    Public MustOverride Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase

End Class

''' <summary>
''' Base of the program's own price series (OTVotingEngine2009.CDP): bars by record with their
''' dates and trading sessions.
''' </summary>
Public MustInherit Class COTDPBase
    Inherits CNSDPBase

    Public MustOverride ReadOnly Property [Date](ByVal nRec As Integer) As Date
    ''' <summary>
    ''' The trading sessions of this series' periodicity and compression.
    ''' </summary>
    Public MustOverride ReadOnly Property TradePeriodPC() As INSTradePeriodPC

End Class
