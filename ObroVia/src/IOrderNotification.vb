' Holds one order notification for an account and symbol at a bar periodicity and date, with
' profit and loss stop levels and an acknowledged flag. It inherits IComparable, so
' implementations define an ordering through CompareTo.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("B32ADC29-6925-408D-B0CD-05CAF06C68AE")> Public Interface IOrderNotification

    Inherits System.IComparable

    Property AccountName() As String

    Property Symbol() As String

    Property Country() As String

    Property Exchange() As String

    Property SymbolType() As enuSymbolType

    Property Periodicity() As enuPeriodicity

    Property Compression() As Short

    ''' <summary>
    ''' Date is a VB keyword, so the property name is bracketed and is written as n.Date in use.
    ''' </summary>
    Property [Date]() As Date

    Property ProfitStopLevel() As Double

    Property LossStopLevel() As Double

    Property Acknowledged() As Boolean

End Interface
