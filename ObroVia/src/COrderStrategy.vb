Option Strict Off
Option Explicit On

''' <summary>
''' An order that a trade plan makes for a strategy: its entry and exit, the plan's own orders and
''' the stops still open.
''' </summary>
Public Class COrderStrategy
    Public bLong As Boolean
    ''' <summary>
    ''' The block or order that made the order; Nothing until the plan has entered.
    ''' </summary>
    Public sSource As String
    Public bMechanical As Boolean
    Public nSigEntryRec As Integer
    Public nSigExitRec As Integer
    Public nEntryRec As Integer
    Public nExitRec As Integer
    Public nEntryExecution As Integer
    Public nExitExecution As Integer
    Public fEntryValue As Single
    Public fExitValue As Single
    Public fEntryExchangeRate As Single
    Public fExitExchangeRate As Single
    Public fMargin As Single
    Public nADV As Integer
    Public fAPR As Single
    Public fProfitPctGross As Single
    Public fProfitPctNet As Single
    Public nFulcrumRec As Integer
    Public nFulcrumEndRec As Integer
    Public aoOrderTradePlan() As COrderTradePlan
    ''' <summary>
    ''' Parallel by index: each stop's name, level and whether it is active.
    ''' </summary>
    Public asStops() As String
    Public afStopLevels() As Single
    Public abStopActive() As Boolean
End Class
