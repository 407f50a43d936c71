Option Strict Off
Option Explicit On

Imports C1.Win.C1TrueDBGrid
Imports ObroVia

''' <summary>
''' The FOLIOfn account window: log in, then the user's accounts, the folios of the account picked,
''' and the holdings and pending orders of the folio picked. A symbol can be bought into the folio
''' at a target percentage, the folio rebalanced to its targets, and its pending orders cancelled.
''' </summary>
Public Class frmFolioView
  Inherits Form

  Private WithEvents moFolio As CFOLIOfn
  Friend ReadOnly txtUserID As New TextBox
  Friend ReadOnly txtPassword As New TextBox With {.UseSystemPasswordChar = True}
  Friend ReadOnly txtSymbol As New TextBox
  Friend ReadOnly txtTarget As New TextBox With {.Text = "3"}
  Friend WithEvents cmdLogin As New Button With {.Text = "Log In"}
  Friend WithEvents cmdBuy As New Button With {.Text = "Buy"}
  Friend WithEvents cmdRebalance As New Button With {.Text = "Rebalance"}
  Friend WithEvents cmdCancelOrders As New Button With {.Text = "Cancel Orders", .AutoSize = True}
  Friend WithEvents grdAccounts As New C1TrueDBGrid
  Friend WithEvents grdFolios As New C1TrueDBGrid
  Friend WithEvents grdHoldings As New C1TrueDBGrid
  Friend ReadOnly grdOrders As New C1TrueDBGrid
  Friend ReadOnly lblStatus As New Label With {.Dock = DockStyle.Bottom, .Height = 20}
  Private moFolios, moHoldings, moOrders As DataView

  Public Sub New()
    Dim oTop As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    Dim oGrids As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 2}

    Text = TL("FOLIOfn Accounts")
    Size = New Size(900, 600)
    oTop.Controls.AddRange(New Control() {New Label With {.Text = TL("User ID"), .AutoSize = True}, txtUserID, New Label With {.Text = TL("Password"), .AutoSize = True}, txtPassword, cmdLogin, _
      New Label With {.Text = TL("Symbol"), .AutoSize = True}, txtSymbol, New Label With {.Text = TL("Target %"), .AutoSize = True}, txtTarget, cmdBuy, cmdRebalance, cmdCancelOrders})
    For Each oGrid As C1TrueDBGrid In New C1TrueDBGrid() {grdAccounts, grdFolios, grdHoldings, grdOrders}
      oGrid.Dock = DockStyle.Fill
      oGrid.AllowUpdate = False
      oGrid.AllowAddNew = False
      oGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
      oGrids.Controls.Add(oGrid)
    Next
    oGrids.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
    oGrids.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
    oGrids.RowStyles.Add(New RowStyle(SizeType.Percent, 50))
    oGrids.RowStyles.Add(New RowStyle(SizeType.Percent, 50))
    Controls.AddRange(New Control() {oGrids, oTop, lblStatus})
    grdHoldings.AllowUpdate = True

    moFolio = New CFOLIOfn(gsINIPath, INI_TABLE_NAME, UNIQUE_ID)
    txtUserID.Text = moFolio.UserID
    txtPassword.Text = moFolio.Password
  End Sub

  ''' <summary>
  ''' Releases the library object when the window closes and clears the module-level reference to
  ''' this window.
  ''' </summary>
  Private Sub frmFolioView_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
    moFolio.Dispose()
    goFolioManager = Nothing
  End Sub

  ''' <summary>
  ''' The library reports progress through this event. Refresh repaints the label at once, so the
  ''' text shows while the calling code is still running.
  ''' </summary>
  Private Sub moFolio_StatusUpate(ByVal sMsg As String) Handles moFolio.StatusUpate
    lblStatus.Text = sMsg
    lblStatus.Refresh()
  End Sub

  ''' <summary>
  ''' Logs in with the user ID and password given and shows the accounts; a refusal is shown.
  ''' </summary>
  Private Sub cmdLogin_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdLogin.Click
    ' The credentials are copied into the library before Connect. On failure, ShowError shows the
    ' library's own LastError if it has one, instead of the generic text.
    moFolio.UserID = txtUserID.Text
    moFolio.Password = txtPassword.Text
    If Not moFolio.Connect() Then
      ShowError(TL("The login failed."))
      Return
    End If
    ' Each grid except the accounts grid is bound to a DataView over the library's table. Row
    ' filters then narrow each view separately and leave the tables themselves unchanged.
    moFolios = New DataView(moFolio.FolioInfoDataTable)
    moHoldings = New DataView(moFolio.FolioHoldingsDataTable)
    moOrders = New DataView(moFolio.FolioOrdersDataTable)
    grdFolios.SetDataBinding(moFolios, "", True)
    grdHoldings.SetDataBinding(moHoldings, "", True)
    ' The holdings grid is cast to DataGridView to reach its columns. Every column except "Target
    ' %" is made read-only, so with AllowUpdate turned back on only targets can be edited.
    For Each oColumn As DataGridViewColumn In CType(grdHoldings, DataGridView).Columns
      oColumn.ReadOnly = oColumn.Name <> "Target %"
    Next
    grdOrders.SetDataBinding(moOrders, "", True)
    ' The accounts grid is bound straight to the table and is never filtered.
    grdAccounts.SetDataBinding(moFolio.AccountInfoDataTable, "", True)
    ' Applies the folio, holding and order filters for whichever account row is current right
    ' after binding.
    ShowFolios()
    lblStatus.Text = TL("Logged in.")
  End Sub

  Private Sub ShowError(ByVal sError As String)
    ' A pending library error replaces the given message. ResetError then clears it, so a later
    ' failure is not reported with this one's text. While gbAutoTesting is set, the message box is
    ' skipped and only the status label changes.
    If moFolio.LastError <> "" Then sError = moFolio.LastError
    lblStatus.Text = sError
    If Not gbAutoTesting Then MsgBox(sError, MsgBoxStyle.Exclamation, Text)
    moFolio.ResetError()
  End Sub

  ''' <summary>
  ''' Returns "" when the grid has no current row or the row has no bound item. The filters then
  ''' become "[Account Number] = ''" and match only rows whose value is empty.
  ''' </summary>
  Private Function Selected(ByVal oGrid As C1TrueDBGrid, ByVal sColumn As String) As String
    If oGrid.CurrentRow Is Nothing OrElse oGrid.CurrentRow.DataBoundItem Is Nothing Then Return ""
    Return CStr(CType(oGrid.CurrentRow.DataBoundItem, DataRowView).Item(sColumn))
  End Function

  Private Sub grdAccounts_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdAccounts.SelectionChanged
    ShowFolios()
  End Sub

  Private Sub grdFolios_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grdFolios.SelectionChanged
    ShowHoldings()
  End Sub

  Private Sub ShowFolios()
    If moFolios Is Nothing Then Return
    ' The selected number goes through SQLFixup before it is placed between quotes in the
    ' RowFilter expression. Folios depend on the account, so the holdings and orders are filtered
    ' again too.
    moFolios.RowFilter = "[Account Number] = '" & BradaTia.modDBUtils.SQLFixup(Selected(grdAccounts, "Account Number")) & "'"
    ShowHoldings()
  End Sub

  Private Sub ShowHoldings()
    If moHoldings Is Nothing Then Return
    ' Holdings and orders share one filter keyed on both account and folio. For example, account
    ' 123 and folio 4 give "[Account Number] = '123' AND [Folio Number] = '4'".
    Dim sFilter As String = "[Account Number] = '" & BradaTia.modDBUtils.SQLFixup(Selected(grdAccounts, "Account Number")) & "' AND [Folio Number] = '" & BradaTia.modDBUtils.SQLFixup(Selected(grdFolios, "Folio Number")) & "'"
    moHoldings.RowFilter = sFilter
    moOrders.RowFilter = sFilter
  End Sub

  ''' <summary>
  ''' A target edited in the holdings grid is checked and kept as the holding's target once the grid has
  ''' ended the edit and the key that ended it (keeping it resets the grid's rows).
  ''' </summary>
  Private Sub grdHoldings_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdHoldings.CellValueChanged
    ' RowIndex is -1 for the header row. Changes in any column other than "Target %" need no
    ' saving.
    If e.RowIndex < 0 OrElse CType(grdHoldings, DataGridView).Columns(e.ColumnIndex).Name <> "Target %" Then Return
    Dim oHolding As DataRowView = grdHoldings.Rows(e.RowIndex).DataBoundItem
    ' The row view is captured now, but saving is queued with BeginInvoke. It runs only after the
    ' grid finishes the edit and the key that ended it. If UpdateTargetPercentage returns False,
    ' the range message is shown.
    BeginInvoke(New MethodInvoker(Sub()
                                    If Not moFolio.UpdateTargetPercentage(oHolding.Item("Account Number"), oHolding.Item("Folio Number"), oHolding.Item("Symbol"), CSng(oHolding.Item("Target %"))) Then
                                      ShowError(TL("A target must be above 0 and at most 100."))
                                    End If
                                  End Sub))
  End Sub

  ''' <summary>
  ''' Sends the folio's order as its holdings' actions and targets now stand, then shows its orders.
  ''' </summary>
  Private Sub PlaceFolioOrder()
    Dim sAccount As String = Selected(grdAccounts, "Account Number")
    Dim sFolio As String = Selected(grdFolios, "Folio Number")
    Dim sFolioName As String = Selected(grdFolios, "Folio Name")

    ' The folio name is reported only when both the modification and the order refresh succeed. A
    ' failed GetOrders leaves the status text as the library last set it.
    If Not moFolio.ModifyExistingFolio(moFolio.AccountName(sAccount), sAccount, sFolioName, sFolio) Then
      ShowError(TL("The order was not placed."))
    ElseIf moFolio.GetOrders(sAccount, sFolio, sFolioName) Then
      lblStatus.Text = TL("The order was placed.")
    End If
    ' The filters are applied again whether or not the order succeeded.
    ShowHoldings()
  End Sub

  Private Sub cmdBuy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBuy.Click
    Dim sAccount As String = Selected(grdAccounts, "Account Number")
    Dim sFolio As String = Selected(grdFolios, "Folio Number")
    ' Leading and trailing spaces are removed and the symbol is upper-cased, so " ibm " becomes
    ' "IBM".
    Dim sSymbol As String = txtSymbol.Text.Trim().ToUpper()

    ' Returns without any message when there is no folio, no symbol, or a target that is not
    ' numeric.
    If sFolio = "" OrElse sSymbol = "" OrElse Not IsNumeric(txtTarget.Text) Then Return
    ' A held symbol gets the new target and a buy action. Otherwise a new holding is added with
    ' the symbol also used as its name, the buy action, the target and the current time.
    If moFolio.HoldingExists(sAccount, sFolio, sSymbol) Then
      moFolio.UpdateTargetPercentage(sAccount, sFolio, sSymbol, CSng(txtTarget.Text))
      moFolio.SetAction(sAccount, sFolio, Selected(grdFolios, "Folio Name"), sSymbol, CFOLIOfn.enuFolioActions.enuBuy)
    Else
      moFolio.AddFolioHolding(sAccount, sFolio, sSymbol, sSymbol, CFOLIOfn.enuFolioActions.enuBuy, CSng(txtTarget.Text), Now)
    End If
    PlaceFolioOrder()
  End Sub

  Private Sub cmdRebalance_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRebalance.Click
    Dim sAccount As String = Selected(grdAccounts, "Account Number")
    Dim sFolio As String = Selected(grdFolios, "Folio Number")

    If sFolio = "" Then Return
    ' Iterates the filtered view, so only the current folio's holdings are marked for rebalancing
    ' before the single order is placed.
    For Each oHolding As DataRowView In moHoldings
      moFolio.SetAction(sAccount, sFolio, Selected(grdFolios, "Folio Name"), CStr(oHolding.Item("Symbol")), CFOLIOfn.enuFolioActions.enuRebalance)
    Next
    PlaceFolioOrder()
  End Sub

  Private Sub cmdCancelOrders_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancelOrders.Click
    ' Cancels every order of the currently selected account and folio, and reports the library's
    ' result in the status label or through ShowError.
    If moFolio.CancelAllOrders(Selected(grdAccounts, "Account Number"), Selected(grdFolios, "Folio Number")) Then
      lblStatus.Text = TL("The orders were cancelled.")
    Else
      ShowError(TL("The orders were not cancelled."))
    End If
  End Sub

End Class
