Imports ObroVia.modLocalize
Imports System.IO
Imports BradaTia
Imports System.Text
Imports ObroVia

Partial Public Class frmIDE
  Inherits frmBase

  ''' <summary>
  ''' Maps bare file name to full path; see SetFiles for duplicates.
  ''' </summary>
  Private moFilePathTable As SortedList
  ''' <summary>
  ''' Set when a script is saved or deleted; cleared after compiling or loading the file list.
  ''' </summary>
  Private mbDirty As Boolean
  ' Keeping a copy of open file name and code to detect the change
  ' in current file so the current file can be saved.
  Private msDebugMsg As StringBuilder

  Friend WithEvents tabControl As System.Windows.Forms.TabControl
  Friend WithEvents txtDebug As System.Windows.Forms.TextBox
  Friend WithEvents pnlBottom As System.Windows.Forms.Panel
  Friend WithEvents pnlTopLeft As System.Windows.Forms.Panel
  Friend WithEvents pnlTopRight As System.Windows.Forms.Panel

  Friend Sub SetFiles(ByVal asPaths() As String, ByVal bAuthorizedPro As Boolean)
    Dim asDirs() As String
    Dim bDirFound As Boolean
    Dim nScriptType As enumVBAScriptType
    Dim sVBADir As String
    Dim nDir As Integer

    TreeView1.Nodes.Clear()

    ' This stuff rarely changes, so I'm adding it manually.
    If bAuthorizedPro Then
      ' Substring(1) drops the leading "\" that GetScriptDirectory returns; the folder
      ' concatenation in the loop below relies on that separator.
      TreeView1.Nodes.Add(CIDE.GetScriptDirectory(enumVBAScriptType.enuSecurity, "").Substring(1))
      TreeView1.Nodes.Add(CIDE.GetScriptDirectory(enumVBAScriptType.enuTrade, "").Substring(1))
      TreeView1.Nodes.Add(CIDE.GetScriptDirectory(enumVBAScriptType.enuOrder, "").Substring(1))
    End If
    ' Add directories that are not standard script types.
    sVBADir = modAppUtils.AppPath & "\VBA"
    ' Named as sVBADir names them, so the comparisons below hold where the separator is "/".
    asDirs = Array.ConvertAll(Directory.GetDirectories(sVBADir), Function(sDir) sVBADir & "\" & Path.GetFileName(sDir))
    For nDir = 0 To asDirs.Length - 1
      bDirFound = False
      ' Compare the directory to standard types, then to the 'Temp' directory,
      ' then to check that we aren't looking at script paths in a non-standard
      ' directory.
      For nScriptType = enumVBAScriptType.enuSecurity To enumVBAScriptType.enuDynamic
        ' A folder is left out if it equals a standard script folder or the Temp folder, or if it
        ' is a parent of a standard script folder; StartsWith with a trailing "\" keeps "VBA\Ab"
        ' from matching "VBA\Abc". All comparisons ignore case.
        bDirFound = bDirFound OrElse (StrComp(asDirs(nDir), sVBADir & CIDE.GetScriptDirectory(nScriptType, ""), CompareMethod.Text) = 0) _
            OrElse (StrComp(asDirs(nDir), sVBADir & "\Temp", CompareMethod.Text) = 0) _
            OrElse (((sVBADir & CIDE.GetScriptDirectory(nScriptType, "")).StartsWith(asDirs(nDir) & "\")))
      Next

      If Not bDirFound Then
        TreeView1.Nodes.Add(System.IO.Path.GetFileName(asDirs(nDir)))
      End If
    Next
    ' Add each of the selected files.

    For nDir = 0 To asPaths.Length - 1
      AddFileToTree(asPaths(nDir), True, False)
      ' The table is keyed by bare file name, so for the same name in two folders the first path
      ' listed wins. The ContainsKey check stops SortedList.Add from throwing on the duplicate.
      If Not moFilePathTable.ContainsKey(System.IO.Path.GetFileName(asPaths(nDir))) Then
        moFilePathTable.Add(System.IO.Path.GetFileName(asPaths(nDir)), asPaths(nDir))
      End If
    Next
    ' Loading the file list is not a change that needs compiling.
    mbDirty = False
    SetTreeViewNodesExpandedAndSelected()

  End Sub
  Friend Sub SwitchToTab(ByVal nTab As enuSwitchToTab)
    Select Case nTab
      Case enuSwitchToTab.enuBuild : tabControl.SelectedTab = tabBuild
      Case enuSwitchToTab.enuDebug : tabControl.SelectedTab = tabDebug
      Case enuSwitchToTab.enuRuntime : tabControl.SelectedTab = tabRuntime
    End Select
  End Sub

  ' Cap number of runtime errors to prevent lag
  Friend Sub ShowRuntimeMessage(ByVal sMessage As String, ByVal bAppend As Boolean)
    ' Kept between calls. A non-append call counts as message 1. Appends are shown up to a count
    ' of 100, call 101 adds one notice, and later appends are dropped until the next non-append
    ' call.
    Static nErrorCount As Integer
    If bAppend Then
      If nErrorCount < 100 Then
        nErrorCount += 1
        txtRuntimeErrors.Text = txtRuntimeErrors.Text & vbCrLf & sMessage
      ElseIf nErrorCount = 100 Then
        nErrorCount += 1
        txtRuntimeErrors.Text = txtRuntimeErrors.Text _
          & vbCrLf & "Too many runtime errors. Runtime error logging disabled. Re-compile to re-enable."
      End If
    Else
      nErrorCount = 1
      txtRuntimeErrors.Text = sMessage
    End If
  End Sub
  ' Cap number of debug messages just to be safe.
  Friend Sub ShowDebugMessage(ByVal sMessage As String, ByVal bAppend As Boolean)
    ' Same cap as runtime messages. Messages are appended with no separator, so callers supply
    ' their own line breaks.
    Static nMsgCount As Integer
    If bAppend Then
      If nMsgCount < 100 Then
        nMsgCount += 1
        msDebugMsg.Append(sMessage)
      ElseIf nMsgCount = 100 Then
        nMsgCount += 1
        msDebugMsg.Append("Too many debug messages. DebugMessages disabled. Re-compile to re-enable debug messages.")
      End If
    Else
      nMsgCount = 1
      msDebugMsg = New StringBuilder(sMessage)
    End If

    txtDebug.Text = msDebugMsg.ToString
  End Sub
  Friend Sub ShowBuildMessage(ByVal sMessage As String, ByVal bAppend As Boolean)
    If bAppend Then
      txtBuild.Text = txtBuild.Text & sMessage
    Else
      txtBuild.Text = sMessage
    End If

    ' Repaint now so messages show before control returns to the message loop.
    txtBuild.Refresh()
  End Sub
  Friend Sub FlushDebugWindow()
    txtDebug.Refresh()
  End Sub

  Friend Sub DeleteVBAFile(ByVal sPath As String)
    ' Clearing the name first makes a later SaveCode(False) exit without writing the deleted file
    ' back.
    msFileName = ""
    msCode = ""
    goMouse.Busy()

    RemoveFileFromTree(sPath)
    moTextEditorControl.NewFile()
    RaiseEvent Delete(sPath)
    ' Marks the project changed so the next SaveAndCompile compiles again without the deleted
    ' script.
    mbDirty = True
    DisplaySelection(TreeView1.SelectedNode)
    goMouse.Done()
  End Sub

  Private Sub SaveTreeViewNodesExpandedAndSelected()
    Dim oCIni As CIni
    Dim sPath As String
    Dim oNode As TreeNode

    ' The same file and "frmIDE" section are read by SetTreeViewNodesExpandedAndSelected and
    ' LoadUI, so keys must stay matched.
    sPath = AppPath & "\\OT.otd"
    oNode = Nothing
    oCIni = New CIni(sPath, "INI")

    'save the node collapsed/expanded status
    Dim sExpandedNodes As String = ""
    For Each oNode In TreeView1.Nodes
      If oNode.IsExpanded() Then
        If sExpandedNodes.Length > 0 Then
          ' Only top-level nodes are recorded. The tab separator is what
          ' SetTreeViewNodesExpandedAndSelected splits on.
          sExpandedNodes += vbTab & oNode.Text
        Else
          sExpandedNodes = oNode.Text
        End If
      End If
    Next
    oCIni.SaveData("frmIDE", "ExpandedNodes", sExpandedNodes)
    ' Save the selected node
    oCIni.SaveData("frmIDE", "SelectedNode", msSelectedNode)

    oCIni.Dispose()
  End Sub

  Public Sub SetTreeViewNodesExpandedAndSelected()
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'BUG FIX FOR GWL-209
    'when delete the last script in one subfolder, the boolean value of oNode.IsExpanded is 
    'changed from True(before delete) to False(after delete).
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'sExpandedNodes is read here, when loading vbaIDE
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Dim sNatveError As String = ""
    Try

      Dim sPath As String
      Dim oCIni As CIni
      Dim oNode As TreeNode
      Dim sExpandedNodes As String
      Dim asNodesExpanded() As String
      Dim sDelimiter As String()


      sPath = AppPath & "\\OT.otd"
      oNode = Nothing
      sExpandedNodes = "" 'aha.. here where the bug is
      sDelimiter = New String(0) {}
      sDelimiter(0) = vbTab
      oCIni = New CIni(sPath, "INI")

      'restore expanded folders
      sExpandedNodes = oCIni.LoadData("frmIDE", "ExpandedNodes", sExpandedNodes)
      'there are two conditions to be overcome here
      '1) frmIDE has no expanded nodes ==>False
      '2) frmIDE has some of its nodes expanded ==>true


      'here we check/put if condition inorder to prevent array out of bond
      'goes like this. There is no expanded item in frmIDE
      If sExpandedNodes.Length = 0 Then
        ' With no expanded folders saved, the saved selection is not restored; the first script
        ' found is selected instead.
        SelectFirstAvailableScript()
      Else

        ' Entries are tab-separated, e.g. "Lists<tab>Strategies". RemoveEmptyEntries drops the
        ' blanks left by doubled tabs.
        asNodesExpanded = sExpandedNodes.Split(sDelimiter, StringSplitOptions.RemoveEmptyEntries)

        Dim k As Integer
        ' Only top-level folders are compared, ignoring case, as only those are saved.
        For Each oNode In TreeView1.Nodes
          For k = 0 To asNodesExpanded.Length - 1
            If StrComp(oNode.Text, asNodesExpanded(k), CompareMethod.Text) = 0 Then
              oNode.Expand()
            End If
          Next
        Next

        ' Select last loaded script from registry
        msSelectedNode = oCIni.LoadData("frmIDE", "SelectedNode", "")
        SetSelectNode(msSelectedNode)
      End If

      oCIni.Dispose()

    Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNatveError)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNatveError, False)
    End Try
  End Sub

  Friend Sub AddFileToTree(ByVal sPath As String, ByVal bAdd As Boolean, ByVal bSelectNode As Boolean)
    ' Simply adds the file to the tree control. If it already exists in the tree,
    ' nothing is done.
    Dim sFileName As String = Path.GetFileName(sPath)
    Dim sKey As String = Path.GetDirectoryName(sPath)
    sKey = Path.GetFileName(sKey)
    Dim nScriptType As enumVBAScriptType
    Dim oRootNode As TreeNode
    Dim oNode As TreeNode = Nothing

    For Each oRootNode In TreeView1.Nodes
      If StrComp(oRootNode.Text, sKey, CompareMethod.Text) = 0 Then
        If bAdd Then
          ' Add the specific vba file to the list.
          ' Adding to existing node.
          oNode = oRootNode.Nodes.Add(sFileName)
        Else
          ' Check that it exists
          For Each oNode In oRootNode.Nodes
            If StrComp(oNode.Text, sFileName, CompareMethod.Text) = 0 Then
              Exit For
            End If
          Next

        End If
        If bSelectNode And oNode IsNot Nothing Then
          TreeView1.SelectedNode = oNode
        End If
        ' Once the parent folder is found, return even if no file node matched.
        Exit Sub

      End If
    Next
    'if the script is 'listfunc', add a 'Lists' node
    If gbDebug Then
      nScriptType = CIDE.DetermineScriptType(sPath)
      If nScriptType = enumVBAScriptType.enuList Then
        'Make sure this particular key doesn't already exist in the tree
        oNode = FindNode(TreeView1.Nodes, "Lists")

        If oNode Is Nothing Then
          'Nope, then add it ourselves.
          oNode = TreeView1.Nodes.Add("Lists")
        End If
        oNode = oNode.Nodes.Add(sKey)
      ElseIf nScriptType = enumVBAScriptType.enuAlert Or nScriptType = enumVBAScriptType.enuIditionStrategy Then
        'OTAdmin of an earlier version does not like a directory being added to the tree
        'add a node of parent folder name -- Strategies
        ' Now have the same bad effect on update subscription page, too. 2009/4/23
        oRootNode = FindNode(TreeView1.Nodes, "Strategies")
        If oRootNode Is Nothing Then
          oRootNode = TreeView1.Nodes.Add("Strategies")
        End If
        ' Strategy scripts are grouped by the folder two levels up: for "...\A\B\f.txt" the key is
        ' "A".
        sKey = Path.GetFileName(Path.GetDirectoryName(Path.GetDirectoryName(sPath)))
        oNode = FindNode(oRootNode.Nodes, sKey)
        If oNode Is Nothing Then
          oNode = oRootNode.Nodes.Add(sKey)

        End If
      Else
        ' Any other script gets a new top-level node named after its folder.
        oNode = TreeView1.Nodes.Add(sKey)
      End If

      If bAdd Then
        ' Add the specific vba file to the list.
        oNode = oNode.Nodes.Add(sFileName)
      End If
      If bSelectNode Then
        'MOVE FOCUS on Treeview ==>prevent immediate double click
        TreeView1.SelectedNode = oNode
      End If

    End If
  End Sub

  ''' <summary>
  ''' Searches one level only, ignoring case; the first match wins.
  ''' </summary>
  Private Shared Function FindNode(ByVal oNodes As TreeNodeCollection, ByVal sNode As String) As TreeNode
    For Each oNode As TreeNode In oNodes
      If StrComp(oNode.Text, sNode, CompareMethod.Text) = 0 Then
        Return oNode
      End If
    Next
    Return Nothing
  End Function

  Private Sub RemoveFileFromTree(ByVal sPath As String)
    'not very elegant, we add the parent node until we find it and remove it
    Dim oNode As TreeNode
    Dim oRootNode As TreeNode
    Dim sFileName As String = Path.GetFileName(sPath)
    Dim sKey As String = Path.GetDirectoryName(sPath)
    sKey = Path.GetFileName(sKey)

    ' Keyed by bare name, like SetFiles, so this drops the entry for any folder holding a file of
    ' that name.
    moFilePathTable.Remove(sFileName)

    For Each oRootNode In TreeView1.Nodes
      If StrComp(oRootNode.Text, sKey, CompareMethod.Text) = 0 Then
        For Each oNode In oRootNode.Nodes
          If StrComp(oNode.Text, sFileName, CompareMethod.Text) = 0 Then
            oNode.Remove()
            ' Leave at once after removing, since the enumeration must not go on over a changed
            ' collection. Only the first match is removed.
            Exit Sub
          End If
        Next
      End If
    Next
  End Sub

  Private Sub SelectFirstAvailableScript()
    Dim oChildNode As TreeNode
    Dim oMainNode As TreeNode

    ' Search for the first file in the list, and select it.
    For Each oMainNode In TreeView1.Nodes
      ' Selects the first file of the first folder that has any. If no folder has files, the
      ' selection is left unchanged.
      oChildNode = oMainNode.FirstNode
      If oChildNode IsNot Nothing Then
        TreeView1.SelectedNode = oChildNode
        Exit Sub
      End If
    Next

  End Sub

  Private Sub SetSelectNode(ByVal sNodeText As String)
    Dim oMainNode As TreeNode
    Dim oNode As TreeNode

    For Each oMainNode In TreeView1.Nodes
      ' A top-level node whose text matches is selected before its children are searched. Only the
      ' first match at any level is selected.
      If StrComp(oMainNode.Text, sNodeText, CompareMethod.Text) = 0 Then
        TreeView1.SelectedNode = oMainNode
        Exit For
      Else
        For Each oNode In oMainNode.Nodes
          If oNode IsNot Nothing Then
            If StrComp(oNode.Text, sNodeText, CompareMethod.Text) = 0 Then
              TreeView1.SelectedNode = oNode
              Exit Sub
            End If
          End If
        Next
      End If
    Next

  End Sub

  ' Fix: 'CR-1366 VBA Editing enhancements' now with intellisense
  Private Sub ProcessErrorLine(ByVal oControl As TextBox)
    Dim sBuffer As String = oControl.Text
    Dim i As Integer
    Dim nLine As Integer
    Dim nPos As Integer
    Dim sLine As String
    Dim asError() As String
    Dim sFileName As String
    Dim sLine2 As String

    Dim asMsgs() As String = Split(sBuffer, vbCrLf)

    For i = 0 To asMsgs.Length - 1
      sLine = asMsgs(i).Trim
      If InStr(sLine, "FileName", CompareMethod.Text) > 0 Then
        ' Only the message line that holds the caret or selection start is acted on; every other
        ' "FileName" line gives -1 and is skipped.
        nPos = GetStartPosInSelection(sBuffer, sLine, oControl.SelectionStart)
        If nPos <> -1 Then

          oControl.Select(nPos, sLine.Length)
          asError = Split(sLine, ";")
          Dim asFilename As String() = Split(asError(0), ":")
          sFileName = asFilename(1).Trim

          ' Build messages give only the file name; the full path comes from the name table.
          sFileName = CStr(moFilePathTable(sFileName))
          moTextEditorControl.Enabled = True
          ' Save the open script before switching to the file with the error, so edits are not
          ' lost.
          SaveCode(False)
          ' Add the file to the tree control, but don't add it to the tree.
          AddFileToTree(sFileName, False, True)
          ' Load the file.
          LoadCode(sFileName)
          ' With no ":" in the second field, the file is still opened but the caret is not moved.
          If asError(1).IndexOf(":") <> -1 Then
            asError = Split(asError(1), ":")
            sLine2 = asError(1).Trim()
            nLine = Integer.Parse(sLine2) - 1

            'show the line
            moTextEditorControl.Focus()

            moTextEditorControl.ActiveTextAreaControl.SelectionManager.ClearSelection()

            moTextEditorControl.ActiveTextAreaControl.Caret.Line = nLine
            moTextEditorControl.ActiveTextAreaControl.ScrollToCaret()
            ' Only handle the first error.
            Exit Sub
          End If

        End If

      End If

    Next
  End Sub

  ' Fix: 'CR-1366 VBA Editing enhancements' now with intellisense
  Private Function GetStartPosInSelection(ByVal sTxt As String, ByVal sLine As String, ByVal nSelStart As Integer) As Integer
    'Search for the line that contains the selection start index, or -1
    Dim nStart As Integer
    ' IndexOf finds only the first copy of the line, so if the same message appears twice, a click
    ' in the second copy returns -1. Example: a line of 30 chars at offset 40 matches a selection
    ' start of 40 through 69.
    nStart = sTxt.IndexOf(sLine)
    If nSelStart < (nStart + sLine.Length) AndAlso nSelStart >= nStart Then
      Return nStart
    Else
      Return -1
    End If
  End Function

  ' Fix: 3522: It is possible to cut all the text from the editor but leave the modified (*) displayed on the tab as if there was text in the editor.
  Private Sub SaveAndCompile(ByVal bForce As Boolean)
    goMouse.Busy()

    SaveCode(False)
    ' SaveCode sets mbDirty only when it writes, so compiling happens only after a save or delete
    ' since the last compile, or when forced.
    If mbDirty Or bForce Then
      RaiseEvent Compile(Me, enuVBACompileProject.enuCurrentScript, "", bForce)
      mbDirty = False
    End If
    goMouse.Done()
  End Sub

  Friend Sub SaveCode(ByVal bForceSave As Boolean)
    ' Writes only when a file is open and its text differs from the last loaded or saved copy,
    ' unless forced.
    If msFileName.Length > 0 AndAlso moTextEditorControl.GetCurrentText <> msCode Then
      ' Save the file.
    ElseIf Not bForceSave Then
      Exit Sub
    End If
    ' Record what was written so the next comparison sees only later edits.
    msCode = moTextEditorControl.GetCurrentText
    moTextEditorControl.SaveFile(msFileName)
    mbDirty = True

  End Sub

  Private Sub LoadCode(ByVal sFileName As String)
    ' Nothing is treated as an empty name.
    If sFileName Is Nothing Then
      sFileName = ""
    End If
    If msFileName <> sFileName Then
      ' Do I really need to keep track of this.
      msFileName = sFileName
    End If

    If File.Exists(msFileName) Then
      ' Load the code into the editor.
      msCode = moTextEditorControl.LoadFile(sFileName, 0, True)
    Else
      ' For a missing file, an empty recorded copy matches the empty editor, so an unedited new
      ' file counts as unchanged.
      msCode = ""
      moTextEditorControl.NewFile()

    End If

  End Sub

  Private Sub LoadUI()
    Dim oCIni As New CIni(AppPath & "\\OT.otd", "INI")
    oCIni.RestoreFormPosition(Me, Me.Location, Me.Size)
    ' Defaults apply when no saved value exists: 150 px panes, InsertParams on, category "All".
    ' Keys must match SaveUI.
    pnlTopLeft.Width = oCIni.LoadData("frmIDE", "LeftPane", 150)
    pnlTopRight.Width = oCIni.LoadData("frmIDE", "RightPane", 150)
    pnlBottom.Height = oCIni.LoadData("frmIDE", "BottomPane", 150)
    chkInsertCodeOnly.Checked = oCIni.LoadData("FormulaBuilder", "InsertCodeOnly", False)
    chkInsertLongNames.Checked = oCIni.LoadData("FormulaBuilder", "InsertLongNames", False)
    chkInsertParams.Checked = oCIni.LoadData("FormulaBuilder", "InsertParams", True)
    Dim sCategory As String = oCIni.LoadData("FormulaBuilder", "ToolboxCategory", "All")
    ctlFormulaBuildingBlocks1.SetCategory(sCategory)
    oCIni.Dispose()

  End Sub

  Private Sub SaveUI()
    Dim sPath As String
    Dim oCIni As CIni
    Dim oNode As TreeNode
    sPath = AppPath & "\\OT.otd"
    oNode = Nothing
    oCIni = New CIni(sPath, "INI")
    oCIni.SaveFormPosition(Me)
    oCIni.SaveData("frmIDE", "LeftPane", pnlTopLeft.Width)
    oCIni.SaveData("frmIDE", "RightPane", pnlTopRight.Width)
    oCIni.SaveData("frmIDE", "BottomPane", pnlBottom.Height)
    oCIni.SaveData("FormulaBuilder", "InsertLongNames", chkInsertLongNames.Checked)
    oCIni.SaveData("FormulaBuilder", "InsertParams", chkInsertParams.Checked)
    oCIni.SaveData("FormulaBuilder", "InsertCodeOnly", chkInsertCodeOnly.Checked)
    oCIni.SaveData("FormulaBuilder", "ToolboxCategory", ctlFormulaBuildingBlocks1.Category)
    ctlFormulaBuildingBlocks1.SaveSettings(sPath)
    SaveTreeViewNodesExpandedAndSelected()
    oCIni.Dispose()
  End Sub

  ' NOTE: This method is heavily affected by changes being made in VBA file loading (with sub-directories)
  ' as it requires an extra file name to be found, and assumes that the folder is the file type, etc.
  ' Fix: 9705: OTVBA fails to create new VBA file when it contains number and underline
  Private Function CreateNewFile(ByVal nScriptType As enumVBAScriptType) As Boolean
    ' Prompt for file name.
    Dim sNewName As String = InputBox(TL("Enter the name for the function"), TL("Function Name")).Trim
    Dim sRelativePath As String
    Dim sFixedFileName As String
    Dim sKey As String


    ' Make sure string isn't empty.
    If Len(sNewName) = 0 Then
      Return False
    End If

    ' Check valid VB.Net names.
    sFixedFileName = FileNameFixup(sNewName)
    ' A name that FileNameFixup would alter is rejected rather than silently renamed.
    If StrComp(sFixedFileName, sNewName) <> 0 Then
      ' Invalid filename!
      MsgBox(TL("'%1' is an invalid filename! Filenames cannot include the characters \/:?*""<>|", sNewName), MsgBoxStyle.Exclamation, TL("Invalid filename"))
      Return False
    End If

    sKey = CIDE.ScriptNameFix(sFixedFileName)
    If StrComp(sFixedFileName, sKey) <> 0 Then
      ' Invalid VB.Net name!
      MsgBox(TL("'%1' is an invalid VB.Net name!\nVB.Net names can only contain letters, and numbers, and must start with a letter.", sNewName), MsgBoxStyle.Exclamation, TL("Invalid VB.Net name"))
      Return False
    End If

    If Editor.TextEditorControl.IsValidDotNetKeyWord(sKey) Then
      ' Invalid filename!
      MsgBox(TL("'%1' is a reserved .Net keyword.", sNewName), MsgBoxStyle.Exclamation, TL("Invalid file name"))
      Return False
    End If

    ' Indicator or function by the same name exists and is incompatible with this name 
    Dim oType As Type
    If goIDE.IsNETConstant(sKey, oType) Then
      ' Invalid filename!
      MsgBox(TL("'%1' is a reserved .Net keyword.", sNewName), MsgBoxStyle.Exclamation, TL("Invalid file name"))
      Return False
    End If

    If goIDE.IsOmniLanguageKeyword(sKey) Then
      ' Invalid filename!
      MsgBox(TL("'%1' is a reserved keyword in OmniLanguage.", sNewName), MsgBoxStyle.Exclamation, TL("Invalid file name"))
      Return False
    End If

    If CIDE.IsNirvanaKeyword(sKey) Then
      ' Invalid filename!
      MsgBox(TL("'%1' is a reserved keyword in OmniLanguage.", sNewName), MsgBoxStyle.Exclamation, TL("Invalid file name"))
      Return False
    End If

    ' Safe to take the first character: the name was checked non-empty above and has not changed
    ' since.
    If InStr("0123456789", sFixedFileName.Substring(0, 1), CompareMethod.Text) > 0 Then
      ' Invalid filename!
      MsgBox(TL("'%1' is an invalid function name! Function names cannot start with a number.", sNewName), MsgBoxStyle.Exclamation, TL("Invalid function name"))
      Return False
    End If

    ' Names without a .txt or .vb extension get .txt, e.g. "MyFunc" becomes "MyFunc.txt".
    If StrComp(Path.GetExtension(sFixedFileName), ".txt", CompareMethod.Text) <> 0 AndAlso _
       StrComp(Path.GetExtension(sFixedFileName), ".vb", CompareMethod.Text) <> 0 Then
      sFixedFileName &= ".txt"
    End If

    ' Names must be unique across all folders, because the table is keyed by bare name.
    If moFilePathTable.ContainsKey(sFixedFileName) Then
      sRelativePath = Path.GetFileName(Path.GetDirectoryName(CStr(moFilePathTable(sFixedFileName)))) _
          & "\" & Path.GetFileName(sFixedFileName)

      MsgBox(TL( _
          "A file with this name already exists! Please enter a unique name."), _
          MsgBoxStyle.Exclamation, TL("Not unique file name: %1", sRelativePath))
      Return False
    End If

    ' Get the currently selected node.
    Dim oRootNodeSelected As TreeNode
    Dim sDir As String

    oRootNodeSelected = TreeView1.SelectedNode
    ' With nothing selected (an empty tree on a fresh install) the script goes to its type's folder.
    If oRootNodeSelected Is Nothing Then oRootNodeSelected = New TreeNode(CIDE.GetScriptDirectory(nScriptType, "").Substring(1))
    ' When a file node is selected, its parent folder is used; only one level up is checked.
    If oRootNodeSelected.Parent IsNot Nothing Then
      ' User has opted to create a new file
      ' underneath an existing file.
      oRootNodeSelected = oRootNodeSelected.Parent
    End If
    sDir = oRootNodeSelected.Text
    ' Scripts are never created in a global folder; they go to the folder of the chosen script
    ' type.
    If CIDE.IsGlobalDirectory(AppPath & "\VBA\" & sDir) Then
      ' This code prevents the creation of new scripts in paths that are not
      ' standard script types, i.e. Spy directories
      sDir = CIDE.GetScriptDirectory(nScriptType, "")
      ' Listed, as the pro tree lists it, so that the new script is shown, opened and saved.
      If FindNode(TreeView1.Nodes, sDir.Substring(1)) Is Nothing Then TreeView1.Nodes.Add(sDir.Substring(1))
    End If

    'before we go further
    'Check if we have an existing directory
    ' if not create one

    If Not Directory.Exists(AppPath & "\VBA\" & sDir) Then
      Directory.CreateDirectory(AppPath & "\VBA\" & sDir)
    End If

    ' The table entry is added before the tree node, so lookups by name already resolve.
    moFilePathTable.Add( _
      sFixedFileName, _
      AppPath & "\VBA\" & sDir & "\" & sFixedFileName)

    Me.AddFileToTree(AppPath & "\VBA\" & sDir & "\" & sFixedFileName, True, True)


    DisplaySelection(TreeView1.SelectedNode)

    ' Set the code generation params.
    If Not (nScriptType = enumVBAScriptType.enuDynamic AndAlso StrComp(sDir, CIDE.GetScriptDirectory(enumVBAScriptType.enuDynamic, ""), CompareMethod.Text) = 0) Then
      moTextEditorControl.Text = CIDE.GetScriptDirective(nScriptType) & vbCrLf & vbCrLf
    Else
      ' Add nothing :)
      moTextEditorControl.Text = ""
    End If
    If nScriptType = enumVBAScriptType.enuSecurity Then
      moTextEditorControl.Text &= "Return 0     ' Return the value calculated by the indicator" & vbCrLf
    End If
    ' Forced so the file is written even when the starting text equals the recorded code, as the
    ' empty Dynamic text can.
    SaveCode(True)

    moTextEditorControl.Refresh()
    moTextEditorControl.Focus()

    Return True
  End Function

  Private Sub InsertBuildingBlock(ByVal sInsertText As String)
    moTextEditorControl.InsertText(sInsertText)
    moTextEditorControl.Focus()
  End Sub

End Class
