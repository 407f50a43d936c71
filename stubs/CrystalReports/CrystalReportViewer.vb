Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

' Stand-in for the Crystal Reports viewer for Windows Forms (CrystalDecisions.Windows.Forms), which
' can't be had here. Its report is the table of rows given as ReportSource: the viewer shows them in
' a grid and prints them (Print button or PrintReport). Group tree, drill-down, refresh button and
' background edge are kept but not used.

''' <summary>
''' Shows a report's rows (a DataTable) and prints them.
''' </summary>
Public Class CrystalReportViewer
    Inherits UserControl

    Private WithEvents moGrid As New DataGridView
    Private WithEvents cmdPrint As New Button
    Private WithEvents moPrintDoc As New PrintDocument
    Private mnPrintRow As Integer

    Public Sub New()
        cmdPrint.Text = "Print"
        cmdPrint.Dock = DockStyle.Top
        moGrid.Dock = DockStyle.Fill
        moGrid.ReadOnly = True
        moGrid.AllowUserToAddRows = False
        moGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Controls.Add(moGrid)
        Controls.Add(cmdPrint)
    End Sub

    Public Property ActiveViewIndex As Integer
    Public Property DisplayBackgroundEdge As Boolean
    Public Property DisplayGroupTree As Boolean
    Public Property ShowGroupTreeButton As Boolean
    Public Property ShowRefreshButton As Boolean
    Public Property EnableDrillDown As Boolean = True

    ''' <summary>
    ''' The report: a DataTable of its rows, or Nothing.
    ''' </summary>
    Public Property ReportSource As Object
        Get
            Return moGrid.DataSource
        End Get
        Set(ByVal value As Object)
            moGrid.DataSource = value
        End Set
    End Property

    ''' <summary>
    ''' The grid the rows are shown in.
    ''' </summary>
    Public ReadOnly Property Grid As DataGridView
        Get
            Return moGrid
        End Get
    End Property

    ''' <summary>
    ''' Prints the report's rows on the default printer.
    ''' </summary>
    Public Sub PrintReport()
        mnPrintRow = 0
        moPrintDoc.Print()
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrint.Click
        Using dlgPrint As New PrintDialog With {.Document = moPrintDoc, .UseEXDialog = True}
            If dlgPrint.ShowDialog(Me) = DialogResult.OK Then PrintReport()
        End Using
    End Sub

    ''' <summary>
    ''' The column names, then one line a row, as many as fit on each page.
    ''' </summary>
    Private Sub moPrintDoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles moPrintDoc.PrintPage
        Dim oTable As DataTable = TryCast(ReportSource, DataTable)
        Dim fY As Single = e.MarginBounds.Top
        Dim fColumn As Single = e.MarginBounds.Width / Math.Max(1, If(oTable Is Nothing, 1, oTable.Columns.Count))
        Dim fLine As Single = Font.GetHeight(e.Graphics)
        If oTable Is Nothing Then Exit Sub
        For nCol As Integer = 0 To oTable.Columns.Count - 1
            e.Graphics.DrawString(oTable.Columns(nCol).ColumnName, Font, Brushes.Black, e.MarginBounds.Left + nCol * fColumn, fY)
        Next
        fY += fLine * 1.5F
        While mnPrintRow < oTable.Rows.Count AndAlso fY + fLine <= e.MarginBounds.Bottom
            For nCol As Integer = 0 To oTable.Columns.Count - 1
                e.Graphics.DrawString(Convert.ToString(oTable.Rows(mnPrintRow)(nCol)), Font, Brushes.Black, e.MarginBounds.Left + nCol * fColumn, fY)
            Next
            fY += fLine
            mnPrintRow += 1
        End While
        e.HasMorePages = mnPrintRow < oTable.Rows.Count
    End Sub

End Class
