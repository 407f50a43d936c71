Option Strict Off
Option Explicit On

Imports C1.Win.C1TrueDBGrid

''' <summary>
''' The program's grids: their common look, their column widths kept in a CIni, and checks of
''' edited cells.
''' </summary>
Public Class CGrid

    Public Enum enuMultiSelect
        dbNoMultiSelect = 0
        ''' <summary>
        ''' Rows are picked by their record selectors, several at a time.
        ''' </summary>
        DisplayCheckBox = 1
    End Enum

    Private ReadOnly mbAllowSort As Boolean

    ''' <summary>
    ''' Sets how rows are selected and whether a click on a column header sorts by that column.
    ''' </summary>
    Public Sub New(ByVal oGrid As C1TrueDBGrid, ByVal nMultiSelect As enuMultiSelect, ByVal bAllowSort As Boolean)
        Dim oView As DataGridView = oGrid

        mbAllowSort = bAllowSort
        oGrid.MultiSelect = If(nMultiSelect = enuMultiSelect.DisplayCheckBox, MultiSelectEnum.Simple, MultiSelectEnum.None)
        oGrid.RecordSelectors = (nMultiSelect = enuMultiSelect.DisplayCheckBox)
        For Each oColumn As DataGridViewColumn In oView.Columns
            SetSortMode(oColumn)
        Next
        AddHandler oView.ColumnAdded, Sub(sender As Object, e As DataGridViewColumnEventArgs) SetSortMode(e.Column)
    End Sub

    Private Sub SetSortMode(ByVal oColumn As DataGridViewColumn)
        oColumn.SortMode = If(mbAllowSort, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
    End Sub

    ''' <summary>
    ''' The look every grid starts with: no adding or deleting rows, no record selectors, columns
    ''' in place, the last column filling the width.
    ''' </summary>
    Public Shared Sub InitGrid(ByVal oGrid As C1TrueDBGrid)
        oGrid.AllowAddNew = False
        oGrid.AllowDelete = False
        oGrid.AllowColMove = False
        oGrid.RecordSelectors = False
        oGrid.ExtendRightColumn = True
    End Sub

    ''' <summary>
    ''' Sets each column's width to the one kept by SaveGrid, else to anColWidths (by position).
    ''' </summary>
    Public Shared Sub LoadGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid, ByVal anColWidths() As Integer)
        Dim nIndex As Integer
        For Each oColumn As C1DisplayColumn In oGrid.Splits(0).DisplayColumns
            Dim nWidth As Integer = If(anColWidths IsNot Nothing AndAlso nIndex < anColWidths.Length, anColWidths(nIndex), oColumn.Width)
            oColumn.Width = oIni.LoadData(GridSection(oGrid), "Width_" & oColumn.Name, nWidth)
            nIndex += 1
        Next
    End Sub

    Public Shared Sub SaveGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid)
        For Each oColumn As C1DisplayColumn In oGrid.Splits(0).DisplayColumns
            oIni.SaveData(GridSection(oGrid), "Width_" & oColumn.Name, oColumn.Width)
        Next
    End Sub

    Private Shared Function GridSection(ByVal oGrid As C1TrueDBGrid) As String
        Return "Grid_" & oGrid.Name
    End Function

    ''' <summary>
    ''' True when the edited text sText is a value of oType; otherwise the edit is cancelled.
    ''' </summary>
    Public Shared Function ValidateGridData(ByVal e As BeforeColUpdateEventArgs, ByVal oType As Type, ByVal sText As String) As Boolean
        Try
            Convert.ChangeType(sText, oType)
            Return True
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            e.Cancel = True
            Return False
        End Try
    End Function

End Class
