Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The symbol performance detail report: each closed trade of a strategy's signals over a symbol's
''' series. A trade is entered at the open of the bar after its entry signal (at the price posted with
''' the signal, when there is one) and left at the open of the bar after its exit signal; with no bar
''' after the signal, at that bar's close. Profit is in points, positive for a gain long or short.
''' </summary>
Public Class CPerformanceDetail

    Protected ReadOnly moTrades As New DataTable("Trades")

    Public Sub New()
        moTrades.Columns.Add("Symbol", GetType(String))
        moTrades.Columns.Add("Strategy", GetType(String))
        moTrades.Columns.Add("Position", GetType(String))
        moTrades.Columns.Add("Entry Date", GetType(Date))
        moTrades.Columns.Add("Entry Price", GetType(Double))
        moTrades.Columns.Add("Exit Date", GetType(Date))
        moTrades.Columns.Add("Exit Price", GetType(Double))
        moTrades.Columns.Add("Profit", GetType(Double))
    End Sub

    ''' <summary>
    ''' Adds the trades of sStrategy's signals over oDP entered from dStart to dEnd (whole days).
    ''' </summary>
    Public Sub AddTrades(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsExBase, ByVal dStart As Date, ByVal dEnd As Date)
        Dim nEntry, nExit, nNextEntry, nLastExit As Integer
        Dim fEntry As Single
        Dim bLong As Boolean

        Do While oSignals.GetNextTrade(0, nEntry, nExit, nNextEntry, nLastExit, fEntry, bLong)
            Dim dEntry As Date = oDP.Date(FillRec(oDP, nEntry))
            If dEntry >= dStart.Date AndAlso dEntry < dEnd.Date.AddDays(1) Then
                Dim dEntryPrice As Double = If(fEntry <> 0, fEntry, oDP.FillPrice(nEntry))
                Dim dExitPrice As Double = oDP.FillPrice(nExit)
                moTrades.Rows.Add(oDP.Symbol, sStrategy, If(bLong, TL("Long"), TL("Short")), dEntry, dEntryPrice, _
                                  oDP.Date(FillRec(oDP, nExit)), dExitPrice, If(bLong, 1, -1) * (dExitPrice - dEntryPrice))
            End If
        Loop
    End Sub

    ''' <summary>
    ''' The bar a signal on bar nRec is filled on: the next one, or nRec itself when it is the last.
    ''' </summary>
    Private Shared Function FillRec(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Integer
        Return Math.Min(nRec + 1, oDP.NumRec - 1)
    End Function

    ''' <summary>
    ''' The symbol's trades in the order they closed.
    ''' </summary>
    Public Overridable Function GetSymbolReport(ByVal sSymbol As String) As DataTable
        Dim oReport As DataTable = moTrades.Clone()
        oReport.TableName = sSymbol
        For Each oRow As DataRow In moTrades.Select("", "[Exit Date]")
            If String.Equals(CStr(oRow("Symbol")), sSymbol, StringComparison.OrdinalIgnoreCase) Then oReport.ImportRow(oRow)
        Next
        Return oReport
    End Function

End Class
