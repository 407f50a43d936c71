Partial Public Class frmIDE
    Inherits ObroVia.frmBase

    ''' <summary>
    ''' WithEvents lets Handles clauses attach; reassigning this field moves those handlers.
    ''' </summary>
    Friend WithEvents mnuPopupNewMeasurement As MenuItem

    ''' <summary>
    ''' Designer container; it may stay Nothing, which Dispose checks before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents mnuMainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFileNewMeasurement As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents menuFileSeperator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSeparator3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSeparator4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSeparator2 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlTopFill As System.Windows.Forms.Panel
    Friend WithEvents SplitterTopLeft As System.Windows.Forms.Splitter
    Friend WithEvents SplitterTopRight As System.Windows.Forms.Splitter
    Friend WithEvents SplitterBottom As System.Windows.Forms.Splitter
    Friend WithEvents Label1 As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Keys ignore case, so "A.txt" and "a.txt" count as one name; this matches the case-blind
        ' tree compares and makes the ContainsKey checks in SetFiles and CreateNewFile catch
        ' either spelling.
        moFilePathTable = New SortedList(StringComparer.OrdinalIgnoreCase)
        ' Empty, not Nothing: SaveCode reads msFileName.Length and compares msCode, so a save
        ' before any file is loaded exits without writing.
        msFileName = ""
        msCode = ""
        msSelectedNode = ""
        ' Created here because an append to ShowDebugMessage before any non-append call writes to
        ' this builder.
        msDebugMsg = New System.Text.StringBuilder
        InitializeEditorControl()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only the designer's container is disposed here, and only on an explicit Dispose;
        ' MyBase.Dispose then runs in both cases.
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
