Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

' Stand-in for ComponentOne's True DBGrid for Windows Forms (C1.Win.C1TrueDBGrid), which can't be
' had here. It is a Windows Forms DataGridView under the names the program's designers and code
' use: it binds a DataTable or DataView and shows and edits its rows. Print, preview, images and
' the designer's property bag are kept but not used.

''' <summary>
''' A data-bound grid.
''' </summary>
Public Class C1TrueDBGrid
    Inherits DataGridView

    Public Event BeforeColUpdate As BeforeColUpdateEventHandler

    Private mnMultiSelect As MultiSelectEnum
    Private mnMarqueeStyle As MarqueeEnum
    Private mbExtendRightColumn As Boolean

    ''' <summary>
    ''' AllowArrows, AllowColSelect and AllowRowSelect are only stored in this stub, so arrow keys
    ''' and column or row selection work the same whatever they are set to; the library's grid
    ''' changes its keyboard and selection behaviour by them.
    ''' </summary>
    Public Property AllowArrows() As Boolean = True
    Public Property AllowColSelect() As Boolean = True
    Public Property AllowRowSelect() As Boolean = True
    ''' <summary>
    ''' FlatStyle and GroupByCaption are only stored here and change nothing on screen; in the
    ''' library, FlatStyle sets how the grid's borders and headers are drawn, and GroupByCaption is
    ''' the text shown in the grouping area.
    ''' </summary>
    Public Property FlatStyle() As FlatModeEnum
    Public Property GroupByCaption() As String
    Public Property PropBag() As String
    Public ReadOnly Property Images() As New List(Of Image)
    Public ReadOnly Property PreviewInfo() As New PrintPreviewInfo
    Public ReadOnly Property PrintInfo() As New PrintInfo

    ''' <summary>
    ''' bHoldFields is ignored in this stub, so the DataGridView builds its columns as it does for
    ''' any new source; in the library, True keeps the columns set up at design time instead of
    ''' rebuilding them from the data source.
    ''' </summary>
    Public Sub SetDataBinding(ByVal oDataSource As Object, ByVal sDataMember As String, ByVal bHoldFields As Boolean)
        DataMember = sDataMember
        DataSource = oDataSource
    End Sub

    Public Property AllowAddNew() As Boolean
        Get
            Return AllowUserToAddRows
        End Get
        Set(ByVal bValue As Boolean)
            AllowUserToAddRows = bValue
        End Set
    End Property

    Public Property AllowDelete() As Boolean
        Get
            Return AllowUserToDeleteRows
        End Get
        Set(ByVal bValue As Boolean)
            AllowUserToDeleteRows = bValue
        End Set
    End Property

    Public Property AllowUpdate() As Boolean
        Get
            Return Not [ReadOnly]
        End Get
        Set(ByVal bValue As Boolean)
            [ReadOnly] = Not bValue
        End Set
    End Property

    Public Property AllowColMove() As Boolean
        Get
            Return AllowUserToOrderColumns
        End Get
        Set(ByVal bValue As Boolean)
            AllowUserToOrderColumns = bValue
        End Set
    End Property

    Public Property AllowRowSizing() As RowSizingEnum
        Get
            Return If(AllowUserToResizeRows, RowSizingEnum.AllRows, RowSizingEnum.None)
        End Get
        Set(ByVal nValue As RowSizingEnum)
            AllowUserToResizeRows = (nValue <> RowSizingEnum.None)
        End Set
    End Property

    ''' <summary>
    ''' The record selectors are the row headers.
    ''' </summary>
    Public Property RecordSelectors() As Boolean
        Get
            Return RowHeadersVisible
        End Get
        Set(ByVal bValue As Boolean)
            RowHeadersVisible = bValue
        End Set
    End Property

    Public Shadows Property MultiSelect() As MultiSelectEnum
        Get
            Return mnMultiSelect
        End Get
        Set(ByVal nValue As MultiSelectEnum)
            mnMultiSelect = nValue
            MyBase.MultiSelect = (nValue <> MultiSelectEnum.None)
        End Set
    End Property

    ''' <summary>
    ''' HighlightRow selects whole rows; the other styles select cells.
    ''' </summary>
    Public Property MarqueeStyle() As MarqueeEnum
        Get
            Return mnMarqueeStyle
        End Get
        Set(ByVal nValue As MarqueeEnum)
            mnMarqueeStyle = nValue
            SelectionMode = If(nValue = MarqueeEnum.HighlightRow, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.RowHeaderSelect)
        End Set
    End Property

    ''' <summary>
    ''' The last column fills the grid's width.
    ''' </summary>
    Public Property ExtendRightColumn() As Boolean
        Get
            Return mbExtendRightColumn
        End Get
        Set(ByVal bValue As Boolean)
            mbExtendRightColumn = bValue
            ExtendColumn()
        End Set
    End Property

    Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
        MyBase.OnDataBindingComplete(e)
        ExtendColumn()
    End Sub

    Private Sub ExtendColumn()
        Dim oLast As DataGridViewColumn = MyBase.Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None)
        If oLast IsNot Nothing Then oLast.AutoSizeMode = If(mbExtendRightColumn, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet)
    End Sub

    Public ReadOnly Property Splits() As SplitCollection
        Get
            Return New SplitCollection(Me)
        End Get
    End Property

    ''' <summary>
    ''' The indexes of the selected rows.
    ''' </summary>
    Public Shadows ReadOnly Property SelectedRows() As SelectedRowCollection
        Get
            Dim oRows As New SelectedRowCollection
            For Each oRow As DataGridViewRow In MyBase.SelectedRows
                oRows.Add(oRow.Index)
            Next
            oRows.Sort()
            Return oRows
        End Get
    End Property

    Public Shadows ReadOnly Property Columns() As C1DataColumnCollection
        Get
            Return New C1DataColumnCollection(Me)
        End Get
    End Property

    ''' <summary>
    ''' The grid column of this name; a name not yet bound gets its column now, as the designer's
    ''' held fields would have it.
    ''' </summary>
    Friend Function GridColumn(ByVal sName As String) As DataGridViewColumn
        If MyBase.Columns.Contains(sName) Then Return MyBase.Columns(sName)
        For Each oColumn As DataGridViewColumn In MyBase.Columns
            If String.Equals(oColumn.DataPropertyName, sName, StringComparison.OrdinalIgnoreCase) Then Return oColumn
        Next
        Dim nIndex As Integer = MyBase.Columns.Add(sName, sName)
        MyBase.Columns(nIndex).DataPropertyName = sName
        Return MyBase.Columns(nIndex)
    End Function

    ''' <summary>
    ''' An edited cell raises BeforeColUpdate before its value is kept; Cancel keeps the editor open.
    ''' </summary>
    Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
        MyBase.OnCellValidating(e)
        If e.Cancel OrElse Not IsCurrentCellDirty Then Exit Sub
        Dim oArgs As New BeforeColUpdateEventArgs(e.ColumnIndex, New C1DisplayColumn(MyBase.Columns(e.ColumnIndex)), Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        RaiseEvent BeforeColUpdate(Me, oArgs)
        e.Cancel = oArgs.Cancel
    End Sub

End Class

Public Enum MultiSelectEnum
    None = 0
    Simple = 1
End Enum

Public Enum MarqueeEnum
    DottedCellBorder = 0
    HighlightRow = 3
End Enum

Public Enum FlatModeEnum
    Standard = 0
End Enum

Public Enum RowSizingEnum
    None = 0
    AllRows = 1
End Enum

Public Class PrintPreviewInfo
    Public Property Location() As Point
    Public Property Size() As Size
    Public Property ZoomFactor() As Double
End Class

Public Class PrintInfo
    Public Property PageSettings() As PageSettings
End Class

Public Class SelectedRowCollection
    Inherits List(Of Integer)
End Class

''' <summary>
''' The grid has one split: all its columns.
''' </summary>
Public Class SplitCollection

    Private ReadOnly moGrid As C1TrueDBGrid

    Friend Sub New(ByVal oGrid As C1TrueDBGrid)
        moGrid = oGrid
    End Sub

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As Split
        Get
            If nIndex <> 0 Then Throw New ArgumentOutOfRangeException("nIndex")
            Return New Split(moGrid)
        End Get
    End Property

End Class

Public Class Split

    Private ReadOnly moGrid As C1TrueDBGrid

    Friend Sub New(ByVal oGrid As C1TrueDBGrid)
        moGrid = oGrid
    End Sub

    Public ReadOnly Property DisplayColumns() As C1DisplayColumnCollection
        Get
            Return New C1DisplayColumnCollection(moGrid)
        End Get
    End Property

    ''' <summary>
    ''' The column headers' style.
    ''' </summary>
    Public ReadOnly Property HeadingStyle() As Style
        Get
            Return New Style(moGrid)
        End Get
    End Property

End Class

Public Class Style

    Private ReadOnly moGrid As C1TrueDBGrid

    Friend Sub New(ByVal oGrid As C1TrueDBGrid)
        moGrid = oGrid
    End Sub

    Public Property ForeColor() As Color
        Get
            Return moGrid.ColumnHeadersDefaultCellStyle.ForeColor
        End Get
        Set(ByVal oColor As Color)
            moGrid.EnableHeadersVisualStyles = False
            moGrid.ColumnHeadersDefaultCellStyle.ForeColor = oColor
        End Set
    End Property

    Public Sub ResetForeColor()
        ForeColor = SystemColors.ControlText
    End Sub

End Class

''' <summary>
''' The grid's columns as shown: by position or name.
''' </summary>
Public Class C1DisplayColumnCollection
    Implements IEnumerable

    Private ReadOnly moGrid As C1TrueDBGrid

    Friend Sub New(ByVal oGrid As C1TrueDBGrid)
        moGrid = oGrid
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return CType(moGrid, DataGridView).Columns.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vIndex As Object) As C1DisplayColumn
        Get
            If TypeOf vIndex Is String Then Return New C1DisplayColumn(moGrid.GridColumn(CStr(vIndex)))
            Return New C1DisplayColumn(CType(moGrid, DataGridView).Columns(CInt(vIndex)))
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Dim colColumns As New List(Of C1DisplayColumn)
        For Each oColumn As DataGridViewColumn In CType(moGrid, DataGridView).Columns
            colColumns.Add(New C1DisplayColumn(oColumn))
        Next
        Return colColumns.GetEnumerator()
    End Function

End Class

Public Class C1DisplayColumn

    Private ReadOnly moColumn As DataGridViewColumn

    Friend Sub New(ByVal oColumn As DataGridViewColumn)
        moColumn = oColumn
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return moColumn.Name
        End Get
    End Property

    Public Property Visible() As Boolean
        Get
            Return moColumn.Visible
        End Get
        Set(ByVal bValue As Boolean)
            moColumn.Visible = bValue
        End Set
    End Property

    ''' <summary>
    ''' A locked column can't be edited.
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Return moColumn.ReadOnly
        End Get
        Set(ByVal bValue As Boolean)
            moColumn.ReadOnly = bValue
        End Set
    End Property

    Public Property Width() As Integer
        Get
            Return moColumn.Width
        End Get
        Set(ByVal nValue As Integer)
            moColumn.Width = nValue
        End Set
    End Property

    Public ReadOnly Property DataColumn() As C1DataColumn
        Get
            Return New C1DataColumn(moColumn)
        End Get
    End Property

End Class

''' <summary>
''' The grid's columns as bound to the data, by position.
''' </summary>
Public Class C1DataColumnCollection

    Private ReadOnly moGrid As C1TrueDBGrid

    Friend Sub New(ByVal oGrid As C1TrueDBGrid)
        moGrid = oGrid
    End Sub

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As C1DataColumn
        Get
            Return New C1DataColumn(CType(moGrid, DataGridView).Columns(nIndex))
        End Get
    End Property

End Class

Public Class C1DataColumn

    Private ReadOnly moColumn As DataGridViewColumn

    Friend Sub New(ByVal oColumn As DataGridViewColumn)
        moColumn = oColumn
    End Sub

    Public ReadOnly Property DataField() As String
        Get
            Return moColumn.DataPropertyName
        End Get
    End Property

    ''' <summary>
    ''' The text of this column in the current row; while it is being edited, the edited text.
    ''' </summary>
    Public Property Text() As String
        Get
            Dim oGrid As DataGridView = moColumn.DataGridView
            If oGrid.CurrentRow Is Nothing Then Return ""
            Dim oCell As DataGridViewCell = oGrid.CurrentRow.Cells(moColumn.Index)
            Return CStr(If(oCell Is oGrid.CurrentCell AndAlso oGrid.IsCurrentCellInEditMode, oCell.EditedFormattedValue, oCell.FormattedValue))
        End Get
        Set(ByVal sText As String)
            Dim oGrid As DataGridView = moColumn.DataGridView
            Dim oCell As DataGridViewCell = oGrid.CurrentRow.Cells(moColumn.Index)
            If oCell Is oGrid.CurrentCell AndAlso oGrid.EditingControl IsNot Nothing Then
                oGrid.EditingControl.Text = sText
            Else
                oCell.Value = sText
            End If
        End Set
    End Property

End Class

Public Delegate Sub BeforeColUpdateEventHandler(ByVal sender As Object, ByVal e As BeforeColUpdateEventArgs)

Public Class BeforeColUpdateEventArgs
    Inherits EventArgs

    Public Sub New(ByVal nColIndex As Integer, ByVal oColumn As C1DisplayColumn, ByVal vOldValue As Object)
        ColIndex = nColIndex
        Column = oColumn
        OldValue = vOldValue
    End Sub

    Public ReadOnly Property ColIndex() As Integer
    Public ReadOnly Property Column() As C1DisplayColumn
    Public ReadOnly Property OldValue() As Object
    Public Property Cancel() As Boolean

End Class
