Imports ObroVia
Imports C1.Win.C1TrueDBGrid

''' <summary>
''' Picks which columns of a results grid are shown: one check box per column, checked when shown.
''' </summary>
Friend Class frmConfigureGrid
    Inherits ObroVia.frmBase

    Friend WithEvents lstColumns As New CheckedListBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 400)
        lstColumns.SetBounds(10, 10, 280, 345)
        lstColumns.CheckOnClick = True
        cmdOK.SetBounds(140, 365, 70, 25)
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.SetBounds(220, 365, 70, 25)
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.Controls.AddRange(New Control() {lstColumns, cmdOK, cmdCancel})
        TranslateForm()
    End Sub

    ''' <summary>
    ''' Lists the grid's columns, checked where visible.
    ''' </summary>
    Friend Sub Initialize(ByVal oGrid As C1TrueDBGrid)
        lstColumns.Items.Clear()
        For Each oColumn As C1DisplayColumn In oGrid.Splits(0).DisplayColumns
            lstColumns.Items.Add(oColumn.Name, oColumn.Visible)
        Next
    End Sub

    ''' <summary>
    ''' True when the column sName is to be shown; a column not listed stays shown.
    ''' </summary>
    Friend Function GetValue(ByVal sName As String) As Boolean
        Dim nIndex As Integer = lstColumns.Items.IndexOf(sName)
        Return nIndex < 0 OrElse lstColumns.GetItemChecked(nIndex)
    End Function

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Configure Grid")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub

End Class
