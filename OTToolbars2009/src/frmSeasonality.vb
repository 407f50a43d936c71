Option Strict Off
Option Explicit On

Imports OTProcess2009

''' <summary>
''' The Seasonality Tool's window: a symbol, and its average change in percent for each calendar
''' month with the number of years it is the average of.
''' </summary>
Friend Class frmSeasonality
    Inherits frmBase

    Friend WithEvents txtSymbol As New TextBox
    Friend WithEvents cmdShow As New Button
    Friend ReadOnly grdMonths As New DataGridView
    Private ReadOnly mlblStatus As New Label
    ''' <summary>
    ''' The tool whose Analyze works the figures out when the seasonality database holds none for a
    ''' symbol.
    ''' </summary>
    Private ReadOnly moTool As CSeasonalityTool
    ''' <summary>
    ''' Country, exchange and type are kept from the last ShowSymbol, so the Show button reuses them
    ''' for whatever symbol is typed; only the symbol changes.
    ''' </summary>
    Private msCountry As String = ""
    Private msExchange As String = ""
    Private mnSymbolType As enuSymbolType

    Public Sub New(ByVal oTool As CSeasonalityTool)
        MyBase.New()
        moTool = oTool
        ClientSize = New Size(260, 340)
        txtSymbol.SetBounds(8, 8, 150, 20)
        cmdShow.SetBounds(166, 6, 86, 24)
        mlblStatus.SetBounds(8, 36, 244, 16)
        grdMonths.SetBounds(8, 56, 244, 276)
        grdMonths.ReadOnly = True
        grdMonths.AllowUserToAddRows = False
        grdMonths.RowHeadersVisible = False
        ' Enter in the symbol box presses Show.
        AcceptButton = cmdShow
        Controls.AddRange(New Control() {txtSymbol, cmdShow, mlblStatus, grdMonths})
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Seasonality")
        cmdShow.Text = TL("Show")
    End Sub

    ''' <summary>
    ''' Shows the symbol's monthly figures; a symbol without bars to work them from shows none.
    ''' </summary>
    Friend Sub ShowSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Dim sEH As String = String.Empty
        Try
            txtSymbol.Text = sSymbol
            msCountry = sCountry
            msExchange = sExchange
            mnSymbolType = nSymbolType
            ' Cleared first, so an empty symbol or a symbol without figures leaves no earlier
            ' symbol's months on screen.
            grdMonths.DataSource = Nothing
            mlblStatus.Text = String.Empty
            If sSymbol = "" Then Exit Sub

            ' The lookup goes by symbol and exchange alone; country and type are only needed to
            ' fetch the daily bars in Analyze, after which the lookup is tried once more.
            Dim oData As CSeasonalityData = goSeasonality.GetSeasonalityData(sSymbol, sExchange)
            If oData Is Nothing Then
                moTool.Analyze(sSymbol, sCountry, sExchange, nSymbolType, False)
                oData = goSeasonality.GetSeasonalityData(sSymbol, sExchange)
            End If
            ' Still Nothing after the analysis means there were no bars to work from.
            If oData Is Nothing Then
                mlblStatus.Text = TL("No seasonal figures for %1.", sSymbol)
                Exit Sub
            End If

            Dim oTable As New DataTable(sSymbol)
            oTable.Columns.Add(TL("Month"), GetType(String))
            oTable.Columns.Add(TL("Change %"), GetType(Single))
            oTable.Columns.Add(TL("Years"), GetType(Short))
            ' One row a month, 1 for January through 12 for December, each with its average change
            ' and the count of years behind it.
            For nMonth As Integer = 1 To 12
                oTable.Rows.Add(MonthName(nMonth), oData.MonthlyChange(nMonth), oData.NumYears(nMonth))
            Next
            grdMonths.DataSource = oTable
            mlblStatus.Text = TL("Average change of each month")
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sEH)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, True)
        End Try
    End Sub

    Private Sub cmdShow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdShow.Click
        ' The typed symbol is trimmed and upper-cased, so " msft " is shown as "MSFT"; blank text
        ' just clears the grid.
        ShowSymbol(txtSymbol.Text.Trim().ToUpperInvariant(), msCountry, msExchange, mnSymbolType)
    End Sub

End Class
