Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' A block's settings: their values to edit, or, for the Strategy Finder, one to pick as a
''' parameter (double-click or Add Parameter).
''' </summary>
Friend Class frmBlockSettings
    Inherits Form

    Friend WithEvents grdSettings As New DataGridView
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button
    Friend WithEvents cmdAddParam As New Button

    ''' <summary>
    ''' The block being edited: its parameters fill the grid, and OK writes the edited values back
    ''' to it.
    ''' </summary>
    Private moBlock As CBlockBase
    ''' <summary>
    ''' Set only in Strategy Finder mode; while it is Nothing the form edits values instead of
    ''' picking one.
    ''' </summary>
    Private mdelAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter

    Public Sub New()
        Me.Size = New Size(360, 300)
        grdSettings.SetBounds(8, 8, 330, 210)
        grdSettings.AllowUserToAddRows = False
        grdSettings.Columns.Add("Setting", TL("Setting"))
        grdSettings.Columns.Add("Value", TL("Value"))
        grdSettings.Columns(0).ReadOnly = True
        cmdOK.SetBounds(8, 228, 100, 25)
        cmdOK.Text = TL("&OK")
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.SetBounds(116, 228, 100, 25)
        cmdCancel.Text = TL("&Cancel")
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdAddParam.SetBounds(224, 228, 114, 25)
        cmdAddParam.Text = TL("&Add Parameter")
        Me.Controls.AddRange(New Control() {grdSettings, cmdOK, cmdCancel, cmdAddParam})
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
    End Sub

    ''' <summary>
    ''' Adds one row of name and value for each parameter. With a delegate the value column is
    ''' read-only and Add Parameter shows; without one the values can be edited.
    ''' </summary>
    Public Sub Initialize(ByVal oBlock As CBlockBase, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter)
        moBlock = oBlock
        mdelAddParam = delAddParam
        Me.Text = oBlock.Name() & " - " & oBlock.UniqueID
        Dim colParameters As SortedList = oBlock.GetParameters()
        For Each sName As String In colParameters.Keys
            grdSettings.Rows.Add(sName, colParameters(sName))
        Next
        grdSettings.Columns(1).ReadOnly = delAddParam IsNot Nothing
        cmdAddParam.Visible = delAddParam IsNot Nothing
    End Sub

    ''' <summary>
    ''' Hands setting sName to the Strategy Finder.
    ''' </summary>
    Public Sub PickSetting(ByVal sName As String)
        ' Does nothing outside Strategy Finder mode; otherwise the block hands the named setting
        ' on through the delegate.
        If mdelAddParam IsNot Nothing Then moBlock.AddParameter(sName, mdelAddParam)
    End Sub

    Private Sub cmdAddParam_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddParam.Click
        ' Takes the setting name from column 0 of the selected row; with no current row nothing
        ' happens.
        If grdSettings.CurrentRow IsNot Nothing Then PickSetting(CStr(grdSettings.CurrentRow.Cells(0).Value))
    End Sub

    Private Sub grdSettings_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdSettings.CellDoubleClick
        ' RowIndex is -1 for the header row, so double-clicking a header picks nothing.
        If e.RowIndex >= 0 AndAlso mdelAddParam IsNot Nothing Then PickSetting(CStr(grdSettings.Rows(e.RowIndex).Cells(0).Value))
    End Sub

    ''' <summary>
    ''' Passes back only values that Single.TryParse accepts in the current culture. For example,
    ''' "2.5" goes in as 2.5, while "abc" or an empty cell leaves that setting out of colValues. The
    ''' dialog then closes through the button's DialogResult.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim colValues As New SortedList
        For Each oRow As DataGridViewRow In grdSettings.Rows
            Dim fValue As Single
            If Single.TryParse(CStr(oRow.Cells(1).Value), fValue) Then colValues(CStr(oRow.Cells(0).Value)) = fValue
        Next
        moBlock.SetParameters(colValues)
    End Sub

End Class
