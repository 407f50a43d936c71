Option Strict Off
Option Explicit On

Imports BradaTia

''' <summary>
''' The formula toolbox beside the script editor: a category list and the building blocks of the
''' chosen category. InsertText is what the selected block puts into a script; double-clicking a
''' block raises InsertSelectedBlock.
''' </summary>
Public Class ctlFormulaBuildingBlocks
    Inherits ObroVia.ctlBase

    Public Const CATEGORY_ALL As String = "All"

    Public Event InsertSelectedBlock(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CategoryChanged(ByVal sNewCategory As String)

    Private WithEvents cboCategory As ComboBox
    Private WithEvents lvwBlocks As ListView
    Private moBlocks As New List(Of CFormulaBuildingBlockOmniLanguage)
    Private msCategory As String = CATEGORY_ALL
    Private mbShowIndicators As Boolean = True
    Private mbShowFunctions As Boolean = True
    Private mbShowPlotting As Boolean = True
    Private mbShowOmniLanguage As Boolean = True

    Public Property InsertCodeOnly As Boolean
    Public Property InsertLongNames As Boolean
    Public Property InsertParameters As Boolean
    Public Property UserType As Editor.Enums.UserType

    Public Sub New()
        cboCategory = New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
        lvwBlocks = New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False}
        lvwBlocks.Columns.Add("Name", 110)
        lvwBlocks.Columns.Add("Description", 200)
        Controls.Add(lvwBlocks)
        Controls.Add(cboCategory)
        cboCategory.Items.Add(CATEGORY_ALL)
        cboCategory.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Starts the toolbox empty on sCategory; the switches say which kinds of block AddBlock takes.
    ''' Column widths come from sDBPath.
    ''' </summary>
    Public Sub Initialize(ByVal sCategory As String, ByVal bLongNames As Boolean, ByVal bParameters As Boolean, ByVal sDBPath As String, _
                          ByVal bShowIndicators As Boolean, ByVal bShowFunctions As Boolean, ByVal bShowPlotting As Boolean, ByVal bShowOmniLanguage As Boolean, _
                          ByVal nUserType As Editor.Enums.UserType)
        Dim oIni As New CIni(sDBPath, "INI")
        InsertLongNames = bLongNames
        InsertParameters = bParameters
        UserType = nUserType
        mbShowIndicators = bShowIndicators
        mbShowFunctions = bShowFunctions
        mbShowPlotting = bShowPlotting
        mbShowOmniLanguage = bShowOmniLanguage
        lvwBlocks.Columns(0).Width = oIni.LoadData("FormulaBuilder", "NameWidth", lvwBlocks.Columns(0).Width)
        lvwBlocks.Columns(1).Width = oIni.LoadData("FormulaBuilder", "DescriptionWidth", lvwBlocks.Columns(1).Width)
        oIni.Dispose()
        moBlocks.Clear()
        cboCategory.Items.Clear()
        cboCategory.Items.Add(CATEGORY_ALL)
        SetCategory(If(String.IsNullOrEmpty(sCategory), CATEGORY_ALL, sCategory))
    End Sub

    ''' <summary>
    ''' Adds a block, and its category to the list, unless the switches leave its kind out.
    ''' </summary>
    Public Sub AddBlock(ByVal oBlock As CFormulaBuildingBlockOmniLanguage)
        Select Case oBlock.Category
            Case CFormulaBuildingBlockOmniLanguage.CATEGORY_OMNILANGUAGE : If Not mbShowOmniLanguage Then Exit Sub
            Case CFormulaBuildingBlockOmniLanguage.CATEGORY_PLOTTING : If Not mbShowPlotting Then Exit Sub
            Case CFormulaBuildingBlockOmniLanguage.CATEGORY_FUNCTIONS : If Not mbShowFunctions Then Exit Sub
            Case Else : If Not mbShowIndicators Then Exit Sub
        End Select
        moBlocks.Add(oBlock)
        If Not cboCategory.Items.Contains(oBlock.Category) Then
            cboCategory.Items.Add(oBlock.Category)
            ' The saved category may only now be in the list: selecting it shows this block too.
            If StrComp(oBlock.Category, msCategory, CompareMethod.Text) = 0 Then
                SetCategory(msCategory)
                Exit Sub
            End If
        End If
        If BlockShown(oBlock) Then AddItem(oBlock)
    End Sub

    ''' <summary>
    ''' The category shown.
    ''' </summary>
    Public ReadOnly Property Category() As String
        Get
            Return msCategory
        End Get
    End Property

    Public Sub SetCategory(ByVal sCategory As String)
        msCategory = sCategory
        For nIndex As Integer = 0 To cboCategory.Items.Count - 1
            If StrComp(CStr(cboCategory.Items(nIndex)), sCategory, CompareMethod.Text) = 0 Then
                If cboCategory.SelectedIndex <> nIndex Then cboCategory.SelectedIndex = nIndex Else FillList()
                Exit Sub
            End If
        Next
        FillList()
    End Sub

    ''' <summary>
    ''' Names the blocks by their long names, or short ones when they have them and long names are
    ''' not asked for.
    ''' </summary>
    Public Sub CheckColumnSettings()
        FillList()
    End Sub

    ''' <summary>
    ''' What the selected block puts into a script: a statement's code (or a formula's when only
    ''' code is asked for), else its name with its parameters or empty brackets.
    ''' </summary>
    Public ReadOnly Property InsertText() As String
        Get
            If lvwBlocks.SelectedItems.Count = 0 Then Return ""
            Dim oBlock As CFormulaBuildingBlockOmniLanguage = CType(lvwBlocks.SelectedItems(0).Tag, CFormulaBuildingBlockOmniLanguage)
            If oBlock.Code.Length > 0 AndAlso (InsertCodeOnly OrElse oBlock.Category = CFormulaBuildingBlockOmniLanguage.CATEGORY_OMNILANGUAGE) Then Return oBlock.Code
            Return BlockName(oBlock) & "(" & If(InsertParameters, oBlock.Parameters, "") & ")"
        End Get
    End Property

    ''' <summary>
    ''' Saves the column widths into sDBPath.
    ''' </summary>
    Public Sub SaveSettings(ByVal sDBPath As String)
        Dim oIni As New CIni(sDBPath, "INI")
        oIni.SaveData("FormulaBuilder", "NameWidth", lvwBlocks.Columns(0).Width)
        oIni.SaveData("FormulaBuilder", "DescriptionWidth", lvwBlocks.Columns(1).Width)
        oIni.Dispose()
    End Sub

    Private Function BlockName(ByVal oBlock As CFormulaBuildingBlockOmniLanguage) As String
        If InsertLongNames OrElse oBlock.ShortName.Length = 0 Then Return oBlock.LongName
        Return oBlock.ShortName
    End Function

    Private Function BlockShown(ByVal oBlock As CFormulaBuildingBlockOmniLanguage) As Boolean
        Return StrComp(msCategory, CATEGORY_ALL, CompareMethod.Text) = 0 OrElse StrComp(msCategory, oBlock.Category, CompareMethod.Text) = 0
    End Function

    Private Sub AddItem(ByVal oBlock As CFormulaBuildingBlockOmniLanguage)
        Dim oItem As ListViewItem = lvwBlocks.Items.Add(BlockName(oBlock))
        oItem.SubItems.Add(oBlock.Description)
        oItem.Tag = oBlock
    End Sub

    Private Sub FillList()
        lvwBlocks.BeginUpdate()
        lvwBlocks.Items.Clear()
        For Each oBlock As CFormulaBuildingBlockOmniLanguage In moBlocks
            If BlockShown(oBlock) Then AddItem(oBlock)
        Next
        lvwBlocks.EndUpdate()
    End Sub

    Private Sub cboCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCategory.SelectedIndexChanged
        If cboCategory.SelectedIndex < 0 Then Exit Sub
        msCategory = CStr(cboCategory.SelectedItem)
        FillList()
        RaiseEvent CategoryChanged(msCategory)
    End Sub

    Private Sub lvwBlocks_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvwBlocks.DoubleClick
        If lvwBlocks.SelectedItems.Count > 0 Then RaiseEvent InsertSelectedBlock(Me, EventArgs.Empty)
    End Sub

End Class
