''' <summary>
''' The criteria library window: lists the named formulas (the library's rules and the technical
''' formulas) and asks its owner to add or edit a fundamental rule or to insert the chosen one.
''' </summary>
Public Class frmCriteriaLibrary
    Inherits ObroVia.frmBase

    Friend WithEvents lvwFormulas As New ListView
    Friend WithEvents cmdAddFundamental As New Button
    Friend WithEvents cmdEdit As New Button
    Friend WithEvents cmdInsert As New Button
    Friend WithEvents cmdClose As New Button

    Public Event AddFundamentalClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event EditFundamentalClick(ByVal sRuleName As String)
    Public Event InsertButtonClick(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)

    Public Sub New()
        Dim pnlButtons As New FlowLayoutPanel
        lvwFormulas.View = View.Details
        lvwFormulas.FullRowSelect = True
        lvwFormulas.MultiSelect = False
        lvwFormulas.HideSelection = False
        lvwFormulas.Dock = DockStyle.Fill
        lvwFormulas.Columns.Add("Name", 140)
        lvwFormulas.Columns.Add("Kind", 80)
        lvwFormulas.Columns.Add("Description", 240)
        pnlButtons.Dock = DockStyle.Bottom
        pnlButtons.Height = 34
        pnlButtons.Controls.AddRange(New Control() {cmdAddFundamental, cmdEdit, cmdInsert, cmdClose})
        cmdClose.DialogResult = DialogResult.Cancel
        ' Docking runs from the last added control back to the first, so pnlButtons takes the
        ' bottom strip first and the Fill list gets the rest.
        Controls.Add(lvwFormulas)
        Controls.Add(pnlButtons)
        ' When the form is shown with ShowDialog, both Escape and the Close button end it with
        ' DialogResult.Cancel.
        CancelButton = cmdClose
        Size = New Size(500, 360)
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Criteria Library")
        cmdAddFundamental.Text = TL("Add...")
        cmdEdit.Text = TL("Edit...")
        cmdInsert.Text = TL("Insert")
        cmdClose.Text = TL("Close")
    End Sub

    ''' <summary>
    ''' Fills the list; bShowInsert offers the Insert button.
    ''' </summary>
    Public Sub Initialize(ByVal bShowInsert As Boolean)
        cmdInsert.Visible = bShowInsert
        UpdateFundamentalFormulas("")
    End Sub

    ''' <summary>
    ''' Lists the named formulas again and selects sName.
    ''' </summary>
    Public Sub UpdateFundamentalFormulas(ByVal sName As String)
        ' The list is rebuilt from the manager's named formulas, in the order the collection
        ' yields them. Each item's Tag holds its CNamedFormula, which SelectedFormula reads back.
        lvwFormulas.Items.Clear()
        For Each oFormula As CNamedFormula In CNamedFormulaMgr.GetInstance().NamedFormulaCollection.Values
            Dim oItem As ListViewItem = lvwFormulas.Items.Add(oFormula.FormulaName)
            oItem.SubItems.Add(If(oFormula.IsTechnical, TL("Technical"), TL("Fundamental")))
            oItem.SubItems.Add(oFormula.Description)
            oItem.Tag = oFormula
            ' The name match ignores case, so "ma" selects a formula named "MA".
            oItem.Selected = String.Equals(oFormula.FormulaName, sName, StringComparison.OrdinalIgnoreCase)
        Next
        ' This call sets the buttons to match whatever selection the loop leaves.
        EnableButtons()
    End Sub

    Private ReadOnly Property SelectedFormula() As CNamedFormula
        Get
            ' Callers get Nothing when no row is selected and must check for it.
            If lvwFormulas.SelectedItems.Count = 0 Then Return Nothing
            Return DirectCast(lvwFormulas.SelectedItems(0).Tag, CNamedFormula)
        End Get
    End Property

    Private Sub EnableButtons() Handles lvwFormulas.SelectedIndexChanged
        ' Technical formulas, and fundamental ones not marked editable, can be inserted but not
        ' edited.
        cmdEdit.Enabled = SelectedFormula IsNot Nothing AndAlso Not SelectedFormula.IsTechnical AndAlso SelectedFormula.IsEditable
        cmdInsert.Enabled = SelectedFormula IsNot Nothing
    End Sub

    Private Sub cmdAddFundamental_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddFundamental.Click
        RaiseEvent AddFundamentalClick(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' A double-click on the list also comes here. The Enabled check means it raises
    ''' EditFundamentalClick only for a selected, editable fundamental formula, so SelectedFormula
    ''' is set.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click, lvwFormulas.DoubleClick
        If cmdEdit.Enabled Then RaiseEvent EditFundamentalClick(SelectedFormula.FormulaName)
    End Sub

    Private Sub cmdInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdInsert.Click
        RaiseEvent InsertButtonClick(Me, New NamedFormulaEventArgs(SelectedFormula))
        ' RaiseEvent runs the owner's handlers before this returns, so the insert is done before
        ' the window closes.
        Close()
    End Sub

End Class
