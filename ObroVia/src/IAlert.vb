' Declares one price alert: the symbol it watches, the chart periodicity and compression, a limit
' and a direction flag, a status and its dates, and a Trendline flag with two date/price anchor
' points. Its quote field and status are typed by enums declared on IAlertManager, so both
' interfaces share those value sets. Clone and CopyProperties duplicate an alert either into a new
' instance or onto an existing one.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("9F759BE6-53C1-4E9F-ADF0-FDB073662E09")> _
Public Interface IAlert

#Region "Methods"

    Function Clone() As IAlert

    Sub CopyProperties(ByVal oAlertSource As IAlert)

#End Region

#Region "Properties"

    Property AlertID As Integer
    Property Symbol As String
    Property Country As String
    Property Exchange As String
    Property SymbolType As enuSymbolType
    Property Periodicity As enuPeriodicity
    Property Compression As Short
    ''' <summary>
    ''' Limit and RTValueHit are Single, so prices carry about seven significant digits.
    ''' </summary>
    Property Limit As Single
    Property DirectionBelow As Boolean
    ''' <summary>
    ''' Typed by IAlertManager.enuAlertType, whose negative members name signal and pattern events
    ''' and whose positive members name quote fields.
    ''' </summary>
    Property RTField As IAlertManager.enuAlertType
    ''' <summary>
    ''' The status enum starts at 0, so an unset Status reads as Alert_Active.
    ''' </summary>
    Property Status As IAlertManager.enuAlertStatus
    Property GTC As Boolean
    Property DateCreated As Date
    Property AlertType As Integer
    Property WAVPath As String
    Property DateHit As Date
    Property RTValueHit As Single
    Property Trendline As Boolean
    Property TrendlineDate1 As Date    '*** Trendline first date
    Property TrendlineDate2 As Date    '*** Trendline second date
    Property TrendlinePrice1 As Single      '*** Trendline first price
    Property TrendlinePrice2 As Single      '*** Trendline second price
    Property AlertSignalType As Integer
    Property AlertSignalDirection As enuSignalAlertDirections
    Property AlertAlwaysActive As Boolean

#End Region

End Interface
