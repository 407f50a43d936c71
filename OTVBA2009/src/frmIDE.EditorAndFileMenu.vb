' Builds the script editor control and handles the File and Edit menus, their popup-menu twins,
' the keyboard shortcuts and the ways the window is closed. A non-empty msFileName means a script
' is loaded, and most commands are enabled or run only when that holds. Edit commands act on
' moTextEditorControl, so InitializeEditorControl must run before any other member here touches
' it. Saving goes through SaveCode and SaveAndCompile, and each new-script command saves the
' current script before calling CreateNewFile. Each event handler wraps its body in a Try whose
' exception filter collects native exception details into oMsg, which LogError then appends to the
' stack trace.
Option Strict Off
Option Explicit On

Imports ObroVia
Imports ObroVia.modLocalize

Imports OTLanguage2009.modTranslate
Imports BradaTia
Imports BradaTia.modAppUtils
Imports OTVBAParser2009.modParser
Imports ObroVia.modOTError
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.IO
Imports System.Drawing.Printing


Partial Public Class frmIDE
    Inherits ObroVia.frmBase


    ''' <summary>
    ''' Creates the editor, places it inside pnlTopFill and sets its view options; GetEditor returns
    ''' Nothing until this has run.
    ''' </summary>
    Public Sub InitializeEditorControl()
        Dim oMsg As String = String.Empty
        Try
            moTextEditorControl = New Editor.TextEditorControl(mbADVANCDEDMODE, AppPath, msLanguageDll, True, True)
            ' Layout is suspended while position, size and anchors are set, so the control is laid
            ' out once at ResumeLayout instead of after each property change.
            moTextEditorControl.SuspendLayout()
            moTextEditorControl.Name = "TextEditorControl"
            Me.pnlTopFill.Controls.Add(moTextEditorControl)
            moTextEditorControl.Location = New System.Drawing.Point(4, 4)
            ' Subtracting 8 and placing the control at (4, 4) leaves a 4-pixel border on every
            ' side; for a 600 by 400 panel the editor is 592 by 392.
            moTextEditorControl.Size = New System.Drawing.Size(Me.pnlTopFill.Width - 8, Me.pnlTopFill.Height - 8)
            ' Anchoring to all four edges makes the editor grow and shrink with the panel while
            ' keeping the 4-pixel border from the initial sizing.
            moTextEditorControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
            moTextEditorControl.IsIconBarVisible = False
            moTextEditorControl.ShowVRuler = True
            ' With TabStop off, form-level Tab navigation skips the editor; OnKeyDown does its own
            ' Tab handling only while the editor is not the active control.
            moTextEditorControl.TabStop = False
            moTextEditorControl.TextEditorProperties.VerticalRulerRow = 599
            moTextEditorControl.ShowLineNumbers = True
            moTextEditorControl.ResumeLayout()
            moTextEditorControl.Show()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, False)
        End Try

    End Sub

Public Event Compile As CompileEventHandler

Public Event Delete As DeleteEventHandler


    ''' <summary>
    ''' Gives other code access to the editor created by InitializeEditorControl.
    ''' </summary>
    Public ReadOnly Property GetEditor() As Editor.TextEditorControl
        Get
            Dim oMsg As String = String.Empty
            Try
                GetEditor = moTextEditorControl
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' OK saves the UI state, hides the form, and then saves and compiles the current script; the
    ''' form stays alive for reuse.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim oMsg As String = String.Empty

        Try

            SaveUI()

            Me.Hide()
            SaveAndCompile(False)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling the close keeps the form object alive, so closing behaves like OK: the window is
    ''' only hidden and can be shown again with its state intact.
    ''' </summary>
    Private Sub frmIDE_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim oMsg As String = String.Empty

        Try
            e.Cancel = True

            SaveUI()

            Me.Hide()
            SaveAndCompile(False)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shortcut keys shown on the menus; OnKeyDown compares pressed keys against these
    ''' same Shortcut values, so a change here changes both the menu text and the key dispatch.
    ''' </summary>
    Private Sub InitShortcutMenus(ByVal bAuthorizedPro As Boolean)

        mnuFilePrint.Shortcut = System.Windows.Forms.Shortcut.CtrlP
        mnuFileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        mnuEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        mnuEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        mnuEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        mnuEditDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        mnuEditGoTo.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        mnuEditSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        mnuEditUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        mnuEditRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
        mnuBuildCompileAll.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        mnuBuildCompile.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftB
        mnuHelpContents.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftF1
        mnuHelpIndex.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftF2
        mnuHelpSearch.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftF3


        'functions for measurement scripting are implemented in the premium version
        'only. The free version lacks support for measurement scripting.
        mnuFileNewMeasurement.Visible = False
        mnuPopupNewMeasurement.Visible = False
    End Sub

    ''' <summary>
    ''' Handles keys at form level: Tab moves focus between controls outside the editor, and menu
    ''' shortcuts are dispatched to their click handlers.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        Dim oMsg As String = String.Empty

        Try
            ' Inside the editor Tab falls through, matches no shortcut below and is left to the
            ' editor.
            If e.KeyData = Keys.Tab And Not Me.ActiveControl Is moTextEditorControl Then         'needs to be redefined for each form to override default windows control set
                Me.SelectNextControl(Me.ActiveControl, True, True, False, True)
                Exit Sub
            End If

            ' File-bound commands need a loaded script, so save, print, go-to and select-all are
            ' ignored when msFileName is empty.
            Dim bGotSelection As Boolean = (msFileName.Length > 0)

            ' KeyCode ORed with Modifiers gives the same number as the matching Shortcut value:
            ' Ctrl+S is Keys.S (83) Or Keys.Control (131072) = 131155, which equals
            ' Shortcut.CtrlS.
            Select Case CType(e.KeyCode Or e.Modifiers, System.Windows.Forms.Shortcut)
                Case mnuFileSave.Shortcut
                    If bGotSelection Then mnuFileSave_Click(mnuFileSave, New EventArgs())
                Case mnuFilePrint.Shortcut
                    If bGotSelection Then mnuFilePrint_Click(mnuFilePrint, New EventArgs())
                Case mnuEditGoTo.Shortcut
                    If bGotSelection Then mnuEditGoTo_Click(mnuEditGoTo, New EventArgs())
                Case mnuEditSelectAll.Shortcut
                    If bGotSelection Then mnuEditSelectAll_Click(mnuEditSelectAll, New EventArgs())
                ' Compile, compile-all and help run whether or not a script is loaded.
                Case mnuBuildCompile.Shortcut
                    mnuBuildCompile_Click(mnuBuildCompile, New EventArgs())
                Case mnuBuildCompileAll.Shortcut
                    mnuBuildCompileAll_Click(mnuBuildCompileAll, New EventArgs())
                Case mnuHelpContents.Shortcut
                    mnuHelpContents_Click(mnuHelpContents, New EventArgs())
                Case mnuHelpIndex.Shortcut
                    mnuHelpIndex_Click(mnuHelpIndex, New EventArgs())
                Case mnuHelpSearch.Shortcut
                    mnuHelpSearch_Click(mnuHelpSearch, New EventArgs())
            End Select

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes the File menu each time it opens, so delete, print, save and save-as are enabled
    ''' only while a script is loaded.
    ''' </summary>
    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFile.Popup
        Dim oMsg As String = String.Empty
        Dim bGotSelection As Boolean

        Try
            bGotSelection = (msFileName.Length > 0)
            mnuFileDelete.Enabled = bGotSelection
            mnuFilePrint.Enabled = bGotSelection
            mnuFileSave.Enabled = bGotSelection
            mnuFileSaveAs.Enabled = bGotSelection
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the File menu, applied to the matching items of the popup menu.
    ''' </summary>
    Private Sub mnuPopup_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopup.Popup
        Dim oMsg As String = String.Empty

        Dim bGotSelection As Boolean
        Try
            bGotSelection = (msFileName.Length > 0)
            mnuPopupDelete.Enabled = bGotSelection
            mnuPopupPrint.Enabled = bGotSelection
            mnuPopupSave.Enabled = bGotSelection
            mnuPopupSaveAs.Enabled = bGotSelection
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Close saves and compiles first, then saves the UI state and hides the form; OK and the
    ''' window's close box run the same steps with the hide before the compile.
    ''' </summary>
    Private Sub mnuFileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileClose.Click
        Dim oMsg As String = String.Empty

        Try
            SaveAndCompile(False)

            SaveUI()

            Me.Hide()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the File menu and the popup menu; the shortcut path in OnKeyDown also lands here.
    ''' </summary>
    Private Sub mnuFileSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileSave.Click, mnuPopupSave.Click
        Dim oMsg As String = String.Empty

        Try

            SaveCode(False)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try

    End Sub

    ''' <summary>
    ''' Saves and compiles with True, where OK, Close and the close box all pass False.
    ''' </summary>
    Private Sub cmdCompile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCompile.Click
        Dim oMsg As String = String.Empty

        Try

            SaveAndCompile(True)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current edits under a new name while leaving the original file as it was on disk.
    ''' </summary>
    Private Sub mnuFileSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileSaveAs.Click, mnuPopupSaveAs.Click
        Dim oMsg As String = String.Empty

        Try
            ' The unsaved edits are captured before the editor is reset to msCode, so they can be
            ' restored on both branches below.
            Dim oCurText As String = moTextEditorControl.GetCurrentText
            Dim oScriptToSave As enumVBAScriptType

            'Hide current file on screen before saving under new filename so that original file remains unchanged
            moTextEditorControl.Text = msCode
            ' The script type comes from the current file name, so the copy is created as the same
            ' kind of script.
            oScriptToSave = CIDE.DetermineScriptType(Me.msFileName)
            If CreateNewFile(oScriptToSave) = True Then  'exits sub if user cancels file save dialog
                ' The edited text is put back after a new file was created. SaveCode(True) then
                ' writes the edits under the new name. On cancel the edits are put back in the
                ' original file's editor, still unsaved.
                moTextEditorControl.Text = oCurText
                Me.SaveCode(True)

                ' Set after SaveCode(True), so anything that later checks mbDirty sees the script
                ' as changed even though it was just written.
                mbDirty = True

            Else
                moTextEditorControl.Text = oCurText
            End If


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Each New command saves the current script first so its edits are not lost when CreateNewFile
    ''' loads the new one.
    ''' </summary>
    Private Sub mnuFileNewIndicator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNewIndicator.Click, mnuPopupNewIndicator.Click
        Dim oMsg As String = String.Empty

        Try

            SaveCode(False)

            CreateNewFile(enumVBAScriptType.INDICATOR)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub


    Private Sub mnuFileNewSystem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNewSystem.Click, mnuPopupNewSystem.Click
        Dim oMsg As String = String.Empty

        Try

            SaveCode(False)

            CreateNewFile(enumVBAScriptType.SYSTEM)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    Private Sub mnuFileNewStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNewStop.Click, mnuPopupNewStop.Click
        Dim oMsg As String = String.Empty

        Try

            SaveCode(False)

            CreateNewFile(enumVBAScriptType.STOP)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same save-then-create sequence as the other New commands, for the measurement script type.
    ''' </summary>
    Private Sub mnuFileNewMeasurement_Click(sender As Object, e As EventArgs) Handles mnuFileNewMeasurement.Click, mnuPopupNewMeasurement.Click
        'functions for measurement scripting are implemented in the premium version, only.
        'The free version lacks support for development of indicators which deviate from 'side by side' 
        'with the price. Therefore, the free version lacks support for measurement scripting.
        Dim oMsg As String = String.Empty
        Try
            SaveCode(False)
            CreateNewFile(enumVBAScriptType.MEASUREMENT)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a project as a folder under AppPath\VBA and adds it as a top-level node in the tree.
    ''' </summary>
    Private Sub mnuFileNewProject_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileNewProject.Click, mnuPopupNewProject.Click
        Dim oMsg As String = String.Empty

        Try

            SaveCode(False)
            Dim oNode As System.Windows.Forms.TreeNode
            Dim FileName As String
            'get a valid project name
            Dim oProjectName As String = InputBox(TL("Enter the name for the project."), TL("New Project"), "").Trim

            If Len(oProjectName) = 0 Then Exit Sub
            ' FileNameFixup is used as a validator: any difference between its result and the
            ' trimmed name means the name held something not allowed, and the name is rejected
            ' instead of silently renamed.
            FileName = FileNameFixup(oProjectName)

            If FileName <> oProjectName Then 'check the name character by character, dont compare via LTRIM
                MsgBox(TL("'%1' is an invalid project name! Projects cannot include the characters \/:?*""<>|", oProjectName), MsgBoxStyle.Exclamation, TL("Invalid project name"))
                Exit Sub
            End If

            'ensure files do not already exist with the name
            If Directory.Exists(AppPath() & "\VBA\" & FileName) Then
                ' 48 is the MsgBox exclamation style, the same icon used by the invalid-name
                ' message above.
                MsgBox(TL("A project with this name already exists! Please enter a unique name."), 48, TL("Not unique file name: %1", AppPath() & "\VBA\" & FileName))
                Exit Sub
            End If
            Directory.CreateDirectory(AppPath() & "\VBA\" & FileName)


            'add to the tree view and select that node
            oNode = Me.TreeView1.Nodes.Add(FileName)
            Me.TreeView1.SelectedNode = oNode

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the script selected in the tree after the user confirms; project nodes cannot be
    ''' deleted here.
    ''' </summary>
    Private Sub mnuFileDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileDelete.Click, mnuPopupDelete.Click
        Dim oMsg As String = String.Empty
        Dim FileName As String
        Dim dr As System.Windows.Forms.DialogResult
        Dim fName As String

        Try

            ' The current script is saved before anything else, even if the command is then
            ' cancelled or rejected.
            SaveCode(False)

            'check that it is a file and there is a selected node
            If TreeView1.SelectedNode Is Nothing Then
                MessageBox.Show(TL("Select a file to delete"), TL("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            ElseIf TreeView1.SelectedNode.Parent Is Nothing Then
                MessageBox.Show(TL("Select a valid file to be deleted"), TL("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Else
                fName = TreeView1.SelectedNode.Text
                ' The parent node's text is the project folder name, which is joined with the file
                ' name into the path below.
                FileName = TreeView1.SelectedNode.Parent.Text
            End If

            ' For project node "Proj1" and file node "Script1.vba" the path is
            ' AppPath\VBA\Proj1\Script1.vba.
            Dim dfile As String = AppPath() + "\VBA\" + FileName + "\" + fName
            'prompt the user if they want to delete the file
            dr = MessageBox.Show(TL("Are you sure you want to delete '%1'?", fName), TL("File Delete"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

            ' Anything other than OK, including closing the dialog, leaves the file in place.
            If dr <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            DeleteVBAFile(dfile)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the editor's current text, including unsaved edits, headed by the project folder and
    ''' file name.
    ''' </summary>
    Private Sub mnuFilePrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFilePrint.Click, mnuPopupPrint.Click
        Dim oMsg As String = String.Empty
        Dim fname As String

        Try
            Dim oPrintText As New CPrintText
            ' Keeps only the last folder and the file name: a msFileName of
            ' ...\VBA\Proj1\Script1.vba becomes Proj1\Script1.vba.
            fname = System.IO.Path.GetFileName(System.IO.Path.GetDirectoryName(msFileName)) + "\" + System.IO.Path.GetFileName(msFileName)
            oPrintText.Print(fname, "", moTextEditorControl.Text)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the Edit menu state each time it opens, from the loaded file, the editor
    ''' selection, the undo stack and the clipboard.
    ''' </summary>
    Private Sub mnuEdit_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEdit.Popup
        Dim oMsg As String = String.Empty
        Dim bPaste As Boolean
        Dim bGotSelection As Boolean
        Dim bGotText As Boolean
        Dim oDataObject As IDataObject
        Dim oMenuItem As MenuItem

        Try
            bGotSelection = (msFileName.Length > 0)
            bGotText = moTextEditorControl.ActiveTextAreaControl.SelectionManager.HasSomethingSelected

            oDataObject = Clipboard.GetDataObject
            ' A missing clipboard data object, or one without text, disables Paste instead of
            ' raising an error.
            bPaste = (Not oDataObject Is Nothing) AndAlso oDataObject.GetDataPresent(DataFormats.Text)

            ' Every item is first set by whether a script is loaded; items not refined below, such
            ' as Go To and Select All, keep that state.
            For Each oMenuItem In mnuEdit.MenuItems
                oMenuItem.Enabled = bGotSelection
            Next

            ' Undo and Redo also need the document's undo stack to have a step in that direction.
            mnuEditUndo.Enabled = (bGotSelection AndAlso moTextEditorControl.Document.UndoStack.CanUndo)
            mnuEditRedo.Enabled = (bGotSelection AndAlso moTextEditorControl.Document.UndoStack.CanRedo)
            ' Cut, Copy and Delete need selected text; Paste needs text on the clipboard.
            mnuEditCut.Enabled = (bGotSelection AndAlso bGotText)
            mnuEditCopy.Enabled = (bGotSelection AndAlso bGotText)
            mnuEditPaste.Enabled = (bGotSelection AndAlso bPaste)
            mnuEditDelete.Enabled = (bGotSelection AndAlso bGotText)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Undo is delegated to the editor, which keeps its own undo stack, the same one checked by
    ''' mnuEdit_Popup.
    ''' </summary>
    Private Sub mnuEditUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditUndo.Click
        Dim oMsg As String = String.Empty
        Try
            moTextEditorControl.Undo()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Redo is delegated to the editor, replaying the steps left on its undo stack after Undo.
    ''' </summary>
    Private Sub mnuEditRedo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditRedo.Click
        Dim oMsg As String = String.Empty

        Try
            moTextEditorControl.Redo()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, oMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + oMsg, True)
        End Try
    End Sub

End Class
