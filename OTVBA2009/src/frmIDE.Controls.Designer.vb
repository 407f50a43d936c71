Imports ObroVia

Partial Class frmIDE
    Inherits ObroVia.frmBase

    Friend WithEvents tabBuild As System.Windows.Forms.TabPage
    Friend WithEvents tabRuntime As System.Windows.Forms.TabPage
    Friend WithEvents tabDebug As System.Windows.Forms.TabPage
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdCompile As System.Windows.Forms.Button
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupCompile As System.Windows.Forms.MenuItem
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents chkInsertParams As System.Windows.Forms.CheckBox
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents chkInsertLongNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkInsertCodeOnly As System.Windows.Forms.CheckBox
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditGoTo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuild As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuildCompile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBuildCompileAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUndo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditRedo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditComment As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUncomment As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditIncreaseIndent As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDecreaseIndent As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpSearch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewIndicator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewSystem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewStop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupNewIndicator As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupNewStop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupNewSystem As System.Windows.Forms.MenuItem

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("OmniLanguage IDE")
        tabBuild.Text = TL("Build")
        tabRuntime.Text = TL("Runtime Errors")
        tabDebug.Text = TL("Debug")
        cmdOK.Text = TL("&OK")
        cmdCompile.Text = TL("&Compile")
        cmdInsert.Text = TL("&Insert")
        chkInsertParams.Text = TL("Insert &Parameters")
        chkInsertLongNames.Text = TL("Insert &Long Names")
        chkInsertCodeOnly.Text = TL("Insert &Code Only")
        mnuFile.Text = TL("&File")
        mnuFileNew.Text = TL("&New...")
        mnuFileNewIndicator.Text = TL("&Indicator...")
        mnuFileNewSystem.Text = TL("&System...")
        mnuFileNewStop.Text = TL("S&top...")
        mnuFileNewProject.Text = TL("&Project...")
        mnuFileSave.Text = TL("&Save")
        mnuFileSaveAs.Text = TL("&Save As...")
        mnuFileDelete.Text = TL("&Delete...")
        mnuFilePrint.Text = TL("&Print...")
        mnuFileClose.Text = TL("&Close")
        mnuPopupNew.Text = TL("&New...")
        mnuPopupNewIndicator.Text = TL("&Indicator...")
        mnuPopupNewSystem.Text = TL("&System...")
        mnuPopupNewStop.Text = TL("S&top...")
        mnuPopupNewProject.Text = TL("&Project...")
        mnuPopupSave.Text = TL("&Save")
        mnuPopupSaveAs.Text = TL("&Save As...")
        mnuPopupDelete.Text = TL("&Delete...")
        mnuPopupPrint.Text = TL("&Print...")
        mnuPopupCompile.Text = TL("&Compile")
        mnuEdit.Text = TL("&Edit")
        mnuEditUndo.Text = TL("&Undo")
        mnuEditRedo.Text = TL("&Redo")
        mnuEditCut.Text = TL("Cu&t")
        mnuEditCopy.Text = TL("&Copy")
        mnuEditPaste.Text = TL("&Paste")
        mnuEditDelete.Text = TL("&Delete")
        mnuEditSelectAll.Text = TL("Select &All")
        mnuEditGoTo.Text = TL("&Go To...")
        mnuEditComment.Text = TL("Co&mment Selection")
        mnuEditUncomment.Text = TL("Unc&omment Selection")
        mnuEditIncreaseIndent.Text = TL("&Increase Line Indent")
        mnuEditDecreaseIndent.Text = TL("Decrea&se Line Indent")
        mnuBuild.Text = TL("&Build")
        mnuBuildCompileAll.Text = TL("&Compile All Projects")
        mnuBuildCompile.Text = TL("Compile Current &Project")
        mnuHelp.Text = TL("&Help")
        mnuHelpContents.Text = TL("&Contents")
        mnuHelpIndex.Text = TL("&Index")
        mnuHelpSearch.Text = TL("&Search")
        ToolTip1.SetToolTip(Me.TreeView1, TL("List of projects and files."))
        ToolTip1.SetToolTip(Me.cmdCompile, TL("Compile all projects."))
        ToolTip1.SetToolTip(Me.cmdOK, TL("Close, and Compile if necessary."))
        ToolTip1.SetToolTip(Me.cmdInsert, TL("Insert the selected code"))
        ToolTip1.SetToolTip(Me.chkInsertParams, TL("When inserting code, also insert parameters."))
        ToolTip1.SetToolTip(Me.chkInsertLongNames, TL("Insert long name, or short name."))
        ToolTip1.SetToolTip(Me.chkInsertCodeOnly, TL("Insert code contained inside the formula, or the formula name."))
        tabBuild.ToolTipText = TL("Displays build errors.")
        tabDebug.ToolTipText = TL("Displays debugging information.")
        tabRuntime.ToolTipText = TL("Displays runtime errors.")
    End Sub

    Public Delegate Sub CompileEventHandler(ByVal sender As Object, ByVal nCompileType As ObroVia.enuVBACompileProject, ByVal sProject As String, ByVal bForce As Boolean)
    Public Delegate Sub DeleteEventHandler(ByVal sFileName As String)

    Friend Enum enuSwitchToTab As Integer
        enuBuild = 0
        enuDebug = 1
        enuRuntime = 2
    End Enum
End Class
