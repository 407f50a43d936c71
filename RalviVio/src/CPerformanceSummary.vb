Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The symbol performance summary report: the symbol's trades (as CPerformanceDetail takes them)
''' summed for each strategy: net profit, trades, winners, largest loss and the largest drawdown of
''' the profit as the trades close.
''' </summary>
Public Class CPerformanceSummary
    Inherits CPerformanceDetail

    Public Overrides Function GetSymbolReport(ByVal sSymbol As String) As DataTable
        Dim oReport As New DataTable(sSymbol)
        oReport.Columns.Add("Strategy", GetType(String))
        oReport.Columns.Add("Net Profit", GetType(Double))
        oReport.Columns.Add("Trades", GetType(Integer))
        oReport.Columns.Add("Winners", GetType(Integer))
        oReport.Columns.Add("Largest Loss", GetType(Double))
        oReport.Columns.Add("Max Drawdown", GetType(Double))
        oReport.PrimaryKey = New DataColumn() {oReport.Columns("Strategy")}

        ' The highest the net profit has been, for each strategy.
        Dim colPeak As New Dictionary(Of String, Double)
        For Each oTrade As DataRow In MyBase.GetSymbolReport(sSymbol).Rows
            Dim sStrategy As String = CStr(oTrade("Strategy"))
            Dim oRow As DataRow = oReport.Rows.Find(sStrategy)
            If oRow Is Nothing Then
                oRow = oReport.Rows.Add(sStrategy, 0, 0, 0, 0, 0)
                colPeak(sStrategy) = 0
            End If
            Dim dProfit As Double = CDbl(oTrade("Profit"))
            Dim dNet As Double = CDbl(oRow("Net Profit")) + dProfit
            oRow("Net Profit") = dNet
            oRow("Trades") = CInt(oRow("Trades")) + 1
            If dProfit > 0 Then oRow("Winners") = CInt(oRow("Winners")) + 1
            oRow("Largest Loss") = Math.Min(CDbl(oRow("Largest Loss")), dProfit)
            colPeak(sStrategy) = Math.Max(colPeak(sStrategy), dNet)
            oRow("Max Drawdown") = Math.Max(CDbl(oRow("Max Drawdown")), colPeak(sStrategy) - dNet)
        Next
        Return oReport
    End Function

End Class
