' Handles the menu commands, project tree, error-output boxes and building-block panel of a script
' editor form. Edit commands forward straight to the shared editor control. Selecting a tree node
' first calls SaveCode for the current text, then DisplaySelection loads the chosen file or blanks
' the editor. Compiling also calls SaveCode first and then raises the Compile event for one
' project or for all of them. Each event handler wraps its body in a Try whose Catch filter first
' passes the native exception pointers to FilterNativeException, and only then calls LogError.
' Initialize refreshes the building blocks on every call, but builds the UI only once.
Imports ObroVia
Imports BradaTia
Imports Editor
Imports Editor.Enums
Imports System
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports OTVBAParser2009
Imports OTLanguage2009
Imports System.Runtime.InteropServices

Partial Public Class frmIDE
    Inherits ObroVia.frmBase

#Region "Properties & Private Fields"

    ''' <summary>
    ''' Shared editor that every edit, go-to, load and insert command acts on. DisplaySelection
    ''' enables it only for leaf nodes whose file sits directly in the project folder.
    ''' </summary>
    Friend moTextEditorControl As Editor.TextEditorControl
    ''' <summary>
    ''' DisplaySelection clears this first and then sets it to the node's text for any non-null
    ''' node, folder nodes included.
    ''' </summary>
    Private msSelectedNode As String
    ''' <summary>
    ''' DisplaySelection clears this, together with msCode, whenever the editor is blanked for a
    ''' folder or empty selection.
    ''' </summary>
    Private msFileName As String
    Private msCode As String
    ''' <summary>
    ''' Set by Initialize after the first LoadUI and InitShortcutMenus, so later calls only reload
    ''' the building blocks.
    ''' </summary>
    Private mbLoaded As Boolean

    Friend WithEvents txtRuntimeErrors As System.Windows.Forms.TextBox
    Friend WithEvents txtBuild As System.Windows.Forms.TextBox
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenu
    Friend WithEvents ctlFormulaBuildingBlocks1 As ctlFormulaBuildingBlocks

#End Region 'Properties & Private Fields

#Region "Event Handlers"

    Private Sub mnuEditCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        ' Starts empty and is handed to the exception filter; whatever it holds afterwards is
        ' appended to the logged stack trace under the native-info heading.
        Dim sNativeExceptionInfo As String = String.Empty
        ' The filter runs before the stack unwinds, so Marshal.GetExceptionPointers still
        ' describes the failing exception. If FilterNativeException returns False, this Catch does
        ' not take the exception and it propagates to the caller.
        Try
            moTextEditorControl.CutText()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' The final True argument and Err.Number/Err.Description are passed through unchanged.
            ' The same logging line is repeated in every handler below.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.CopyText()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.PasteText()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDelete.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.Delete()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditComment.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.AddCommentBlock()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditUncomment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUncomment.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.RemoveCommentBlock()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditIncreaseIndent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditIncreaseIndent.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.IncreaseLineIndent()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditDecreaseIndent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditDecreaseIndent.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.DecreaseLineIndent()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuEditSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSelectAll.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            moTextEditorControl.SelectAll()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a 1-based line number and moves the caret there. The entered value is clamped to
    ''' the document, so the caret never moves past either end.
    ''' </summary>
    Private Sub mnuEditGoTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditGoTo.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim iNewLineNumber As Integer
            Dim iTotalNumberOfLines As Integer
            Dim sNewLineNumber As String
            ' Nothing happens when the editor is disabled, which is the case for folder nodes and
            ' for scripts loaded read-only.
            If Not moTextEditorControl.Enabled Then Exit Sub
            iTotalNumberOfLines = moTextEditorControl.Document.TotalNumberOfLines
            ' The caret line is zero-based, so 1 is added to offer the current line in the 1-based
            ' form the prompt shows.
            iNewLineNumber = moTextEditorControl.ActiveTextAreaControl.Caret.Line + 1
            sNewLineNumber = InputBox(TL("Line number (1 - %1)", iTotalNumberOfLines), TL("Go To Line"), iNewLineNumber.ToString)
            ' InputBox returns an empty string on Cancel, so cancelling leaves the caret where it
            ' was.
            If sNewLineNumber.Length > 0 Then
                ' IsNumeric also accepts decimals such as "12.5". In that case CInt rounds the
                ' value, and a value beyond Integer range makes CInt throw into the Catch filter.
                If Not IsNumeric(sNewLineNumber) Then
                    MsgBox("You must enter a numeric value!", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                ' Converts to zero-based. With a 100-line document, typing 250 gives 249, which is
                ' clamped to 99; typing 0 gives -1, which is clamped to 0.
                iNewLineNumber = CInt(sNewLineNumber) - 1
                If iNewLineNumber < 0 Then
                    iNewLineNumber = 0
                ElseIf CSng(sNewLineNumber) > iTotalNumberOfLines - 1 Then
                    iNewLineNumber = iTotalNumberOfLines - 1
                End If
                ' The selection is cleared before the caret moves, so no old highlight is left
                ' around the new position. ScrollToCaret then brings the target line into view.
                moTextEditorControl.Focus()
                moTextEditorControl.ActiveTextAreaControl.SelectionManager.ClearSelection()
                moTextEditorControl.ActiveTextAreaControl.Caret.Line = iNewLineNumber
                moTextEditorControl.ActiveTextAreaControl.ScrollToCaret()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for both the Build menu and the tree's popup menu. It compiles the project that owns
    ''' the selected node.
    ''' </summary>
    Private Sub mnuBuildCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuildCompile.Click, mnuPopupCompile.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim sParentDirectory As String
            ' With no node selected there is nothing to compile, and the handler returns before
            ' the busy cursor is shown.
            If TreeView1.SelectedNode Is Nothing Then Exit Sub
            ' A root node is itself the project folder; for a file node the project is its
            ' parent's text.
            If TreeView1.SelectedNode.Parent Is Nothing Then
                sParentDirectory = TreeView1.SelectedNode.Text
            Else
                sParentDirectory = TreeView1.SelectedNode.Parent.Text
            End If
            goMouse.Busy()
            ' SaveCode runs before the Compile event is raised, so the editor's pending text is
            ' handled before the build starts.
            SaveCode(False)
            ' A project folder that CIDE reports as global makes every project compile, with an
            ' empty project name. Any other folder compiles only its own project.
            If CIDE.IsGlobalDirectory(AppPath() & "\VBA\" & sParentDirectory) = True Then
                RaiseEvent Compile(Me, enuVBACompileProject.AllProjects, "", True)
            Else
                RaiseEvent Compile(Me, enuVBACompileProject.SpecificProject, sParentDirectory, True)
            End If
            goMouse.Done()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuBuildCompileAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBuildCompileAll.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Compile All delegates entirely to SaveAndCompile, passing True.
            SaveAndCompile(True)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' All three help commands open the same help file under AppPath()\Manuals and differ
            ' only in the pane they request.
            CHTMLHelp.DisplayContents(Me, AppPath() & "\Manuals\OmniLanguage.chm")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            CHTMLHelp.DisplayIndex(Me, AppPath() & "\Manuals\OmniLanguage.chm")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSearch.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            CHTMLHelp.DisplaySearch(Me, AppPath() & "\Manuals\OmniLanguage.chm")
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' The order matters here. SaveCode must run while the editor still holds the previous file's
    ''' text, because DisplaySelection replaces that text with the new selection.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            SaveCode(False)
            DisplaySelection(e.Node)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Only a right-click selects and shows the popup; other buttons leave the tree's own
            ' click handling alone.
            If e.Button = MouseButtons.Right Then
                ' Selects the node under the cursor first, so popup commands such as Compile act
                ' on that node. Changing SelectedNode raises AfterSelect, which saves and displays
                ' it. Clicking empty space yields Nothing, and popup Compile then exits early.
                TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
                mnuPopup.Show(TreeView1, New System.Drawing.Point(e.X, e.Y))
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Decides what the editor shows for a tree node. Folder-like nodes blank and disable it; leaf
    ''' nodes load a file from a folder under AppPath()\VBA, named after the parent node.
    ''' </summary>
    Private Sub DisplaySelection(ByVal oNode As System.Windows.Forms.TreeNode)
        msSelectedNode = ""
        ' A null node, a root node, or a node with children is treated as a folder, so the editor
        ' is emptied, disabled and its line numbers hidden.
        If oNode Is Nothing OrElse oNode.Parent Is Nothing OrElse oNode.GetNodeCount(False) > 0 Then
            moTextEditorControl.Enabled = False
            moTextEditorControl.NewFile()
            moTextEditorControl.ShowLineNumbers = False
            msCode = ""
            msFileName = ""
        Else
            moTextEditorControl.Enabled = True
            moTextEditorControl.ShowLineNumbers = True
            Dim sVBADirectory As String = AppPath() & "\VBA\"
            ' Looks first for the file directly in the project folder. For node "Foo.vb" under
            ' "Proj" that is AppPath()\VBA\Proj\Foo.vb, and a file found there stays editable.
            If File.Exists(sVBADirectory & oNode.Parent.Text & "\" & oNode.Text) Then
                LoadCode(sVBADirectory & oNode.Parent.Text & "\" & oNode.Text)
            ElseIf File.Exists(sVBADirectory & CIDE.GetScriptDirectory(enumVBAScriptType.Indicators, oNode.Parent.Text) & "\" & oNode.Text) Then
                LoadCode(sVBADirectory & CIDE.GetScriptDirectory(enumVBAScriptType.Indicators, oNode.Parent.Text) & "\" & oNode.Text)
                moTextEditorControl.Enabled = False
                msSelectedNode = oNode.Text
            ElseIf File.Exists(sVBADirectory & CIDE.GetScriptDirectory(enumVBAScriptType.Functions, oNode.Parent.Text) & "\" & oNode.Text) Then
                LoadCode(sVBADirectory & CIDE.GetScriptDirectory(enumVBAScriptType.Functions, oNode.Parent.Text) & "\" & oNode.Text)
                moTextEditorControl.Enabled = False
            ElseIf File.Exists(sVBADirectory & CIDE.GetScriptDirectory(enumVBAScriptType.Systems, oNode.Parent.Text) & "\" & oNode.Text) Then
                LoadCode(sVBADirectory & CIDE.GetScriptDirectory(enumVBAScriptType.Systems, oNode.Parent.Text) & "\" & oNode.Text)
                moTextEditorControl.Enabled = False
            Else
                ' If none of the four paths exists, the direct project-folder path is still passed
                ' to LoadCode, with the editor left enabled.
                LoadCode(sVBADirectory & oNode.Parent.Text & "\" & oNode.Text)
            End If
        End If
        If Not oNode Is Nothing Then
            msSelectedNode = oNode.Text
        End If
    End Sub

    Private Sub txtBuild_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuild.DoubleClick
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Both output boxes share ProcessErrorLine, which is given the box that was
            ' double-clicked.
            ProcessErrorLine(txtBuild)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub txtRuntimeErrors_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRuntimeErrors.DoubleClick
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ProcessErrorLine(txtRuntimeErrors)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsert.Click
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The Insert button and the control's own InsertSelectedBlock event both insert
            ' whatever text the building-block control currently produces.
            InsertBuildingBlock(ctlFormulaBuildingBlocks1.InsertText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub ctlFormulaBuildingBlocks1_InsertSelectedBlock(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlFormulaBuildingBlocks1.InsertSelectedBlock
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            InsertBuildingBlock(ctlFormulaBuildingBlocks1.InsertText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the insert options that apply to the category now shown, reading the control's
    ''' Category property.
    ''' </summary>
    Private Sub ctlFormulaBuildingBlocks1_CategoryChanged(ByVal sNewCategory As String) Handles ctlFormulaBuildingBlocks1.CategoryChanged
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim bAll As Boolean
            ' StrComp with CompareMethod.Text is case-insensitive, so "all" and "ALL" also count
            ' as the All category.
            bAll = (StrComp(ctlFormulaBuildingBlocks1.Category, "All", CompareMethod.Text) = 0)
            ' Code-only insertion can be switched on only for All or "Criteria Library".
            chkInsertCodeOnly.Enabled = bAll OrElse StrComp(ctlFormulaBuildingBlocks1.Category, "Criteria Library", CompareMethod.Text) = 0
            ' Long-name insertion is available for every category except "OmniLanguage" and
            ' "Plotting", and always when All is selected.
            chkInsertLongNames.Enabled = bAll OrElse ((StrComp(ctlFormulaBuildingBlocks1.Category, "OmniLanguage", CompareMethod.Text) <> 0) AndAlso (StrComp(ctlFormulaBuildingBlocks1.Category, "Plotting", CompareMethod.Text) <> 0))
            ctlFormulaBuildingBlocks1.CheckColumnSettings()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub chkInsertParams_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInsertParams.CheckedChanged
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Each of these checkbox handlers copies the checkbox state into the matching property
            ' of the control, so the next InsertText reflects it.
            ctlFormulaBuildingBlocks1.InsertParameters = chkInsertParams.Checked
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub chkInsertLongNames_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInsertLongNames.CheckedChanged
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ctlFormulaBuildingBlocks1.InsertLongNames = chkInsertLongNames.Checked
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

    Private Sub chkInsertCodeOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInsertCodeOnly.CheckedChanged
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ctlFormulaBuildingBlocks1.InsertCodeOnly = chkInsertCodeOnly.Checked
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Can be called again on the same form: the building blocks are rebuilt on every call, while
    ''' the UI and shortcut menus are built only the first time.
    ''' </summary>
    Friend Sub Initialize(ByVal bAuthorizedPro As Boolean)

        ' Runs before the mbLoaded check, so the building blocks pick up the current checkbox
        ' states and data file on every call, not only the first.
        InitializeBuildingBlocks()

        If Not mbLoaded Then
            LoadUI()

            '----------------------------------------------------------------------------------
            ' Add Shortcut Menus
            '----------------------------------------------------------------------------------
            InitShortcutMenus(bAuthorizedPro)

            mbLoaded = True
        End If
    End Sub

    Friend Sub InitializeBuildingBlocks()
        ' Reuses the control's current Category and the two checkbox states, so reinitializing
        ' keeps the user's view. The data comes from OT.otd under AppPath().
        ctlFormulaBuildingBlocks1.Initialize(ctlFormulaBuildingBlocks1.Category, chkInsertLongNames.Checked, chkInsertParams.Checked, AppPath() & "\OT.otd", True, True, True, True, UserType.OmniLanguage)
        ' The OmniLanguage blocks are added only after Initialize has set up the control.
        CFormulaBuildingBlockOmniLanguage.AddOmniLanguage(ctlFormulaBuildingBlocks1)
    End Sub

End Class
