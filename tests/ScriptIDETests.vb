Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ObroVia
Imports OTVBA2009

''' <summary>
''' The script IDE (OTVBA2009.CIDE, frmIDE) and OmniPilot's compiler (CIDEOuterloop) on scripts
''' under AppPath\VBA.
''' </summary>
<Collection("ScriptIDE")>
Public Class ScriptIDETests

    Private Shared ReadOnly msVBA As String = BradaTia.modAppUtils.AppPath & "\VBA"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test here runs with gbAutoTesting set
    ''' before it touches the IDE.
    ''' </summary>
    Public Sub New()
        modMain.gbAutoTesting = True
    End Sub

    ''' <summary>
    ''' Deletes any earlier copy of the project folder with its files and creates it again empty, so
    ''' a test sees only the scripts it writes. For example, NewProject("IdeProj") returns msVBA
    ''' &amp; "\IdeProj".
    ''' </summary>
    Private Shared Function NewProject(ByVal sName As String) As String
        Dim sDir As String = msVBA & "\" & sName
        If Directory.Exists(sDir) Then Directory.Delete(sDir, True)
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>
    ''' Looks only at the direct children of the collection given, not deeper levels, and compares
    ''' Text exactly. It returns Nothing when no node matches, which the tests assert on after a
    ''' delete.
    ''' </summary>
    Private Shared Function FindNode(ByVal oNodes As TreeNodeCollection, ByVal sText As String) As TreeNode
        For Each oNode As TreeNode In oNodes
            If oNode.Text = sText Then Return oNode
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Answers the next input box with sName, or cancels it when sName is Nothing.
    ''' </summary>
    Private Shared Function AnswerInputBox(ByVal sName As String) As Timer
        ' Polls every 50 ms. The box is modal, so the caller's PerformClick does not return until
        ' the box closes, and the answer can only come from a tick raised inside the box's own
        ' message loop.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    ' The last open modal form is taken as the box. Until one is
                                    ' shown, each tick exits and the timer keeps polling.
                                    Dim oBox As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Modal)
                                    If oBox Is Nothing Then Exit Sub
                                    ' Stopped before acting, so a modal form opened later is not
                                    ' answered by the same timer: one timer answers one box.
                                    oTimer.Stop()
                                    If sName Is Nothing Then oBox.CancelButton.PerformClick() : Exit Sub
                                    ' The first TextBox of the box gets the name, and its
                                    ' AcceptButton confirms it, as typing and OK would.
                                    oBox.Controls.OfType(Of TextBox)().First().Text = sName
                                    oBox.AcceptButton.PerformClick()
                                End Sub
        oTimer.Start()
        ' Returned so the caller can dispose it, through Using or in Finally, also when no box
        ' ever appears.
        Return oTimer
    End Function

    <Fact>
    Public Sub IDEListsEditsSavesAndDeletesAScript()
        Dim sDir As String = NewProject("IdeProj")
        ' The script starts with the directive GetScriptDirective gives for INDICATOR, then
        ' "Return 0", so the editor's text can be checked once the script is selected.
        File.WriteAllText(sDir & "\Ind1.txt", CIDE.GetScriptDirective(enumVBAScriptType.INDICATOR) & vbCrLf & "Return 0" & vbCrLf)

        ' All later steps reach the form through the instance's IDEForm after ShowIDE; the Finally
        ' hides the form rather than disposing it.
        CIDE.GetInstance().ShowIDE(False)
        Dim oForm As frmIDE = CIDE.GetInstance().IDEForm
        Try
            Dim oProject As TreeNode = FindNode(oForm.TreeView1.Nodes, "IdeProj")
            Assert.NotNull(oProject)
            Dim oScript As TreeNode = FindNode(oProject.Nodes, "Ind1.txt")
            Assert.NotNull(oScript)

            ' Selecting the script's node is what loads the file into the editor; the next assert
            ' checks that.
            oForm.TreeView1.SelectedNode = oScript
            Assert.Contains("Return 0", oForm.moTextEditorControl.Text)
            oForm.moTextEditorControl.Text = "#Indicator" & vbCrLf & "Return 7" & vbCrLf
            ' Save As, cancelled: the edits stay in the editor, unsaved.
            Using AnswerInputBox(Nothing)
                oForm.mnuFileSaveAs.PerformClick()
            End Using
            ' The box took the focus; the user's next click gives it back to the tree.
            oForm.TreeView1.Focus()
            Assert.Contains("Return 7", oForm.moTextEditorControl.Text)
            Assert.Contains("Return 0", File.ReadAllText(sDir & "\Ind1.txt"))
            ' Only this save writes the editor's text: the file changes from "Return 0" to "Return
            ' 7" here, not at the cancelled Save As.
            oForm.SaveCode(False)
            Assert.Contains("Return 7", File.ReadAllText(sDir & "\Ind1.txt"))

            ' Deleting removes both the file and its node, checked on the project node fetched
            ' before the delete.
            oForm.DeleteVBAFile(sDir & "\Ind1.txt")
            Assert.False(File.Exists(sDir & "\Ind1.txt"))
            Assert.Null(FindNode(oProject.Nodes, "Ind1.txt"))
        Finally
            oForm.Hide()
        End Try
    End Sub

    <Fact>
    Public Sub NewSystemOnAFreshInstallGoesWhereTheStrategyRunFindsIt()
        ' A fresh install: the program's folder has no VBA folders, so the IDE's tree is empty.
        Dim sKept As String = msVBA & ".kept"
        ' Moved aside rather than deleted, so the Finally can put back the very folder that was
        ' there before the test.
        If Directory.Exists(msVBA) Then Directory.Move(msVBA, sKept)
        ' Started before the click: the answer "FreshSys" must come from a tick while the modal
        ' name box runs.
        Dim oTimer As Timer = AnswerInputBox("FreshSys")
        Try
            CIDE.GetInstance().ShowIDE(False)
            CIDE.GetInstance().IDEForm.mnuFileNewSystem.PerformClick()
            ' The new file must be listed by GetScriptFiles for enuSystem, and its path under
            ' Systems must be typed as a system.
            Assert.Contains(CIDE.GetScriptFiles(enumVBAScriptType.enuSystem), Function(s) Path.GetFileName(s) = "FreshSys.txt")
            Assert.Equal(enumVBAScriptType.enuSystem, CIDE.DetermineScriptType(msVBA & "\Systems\FreshSys.txt"))
        Finally
            oTimer.Dispose()
            CIDE.GetInstance().IDEForm.Hide()
            ' The folder the IDE created is deleted first, because Directory.Move fails when its
            ' target already exists.
            If Directory.Exists(msVBA) Then Directory.Delete(msVBA, True)
            If Directory.Exists(sKept) Then Directory.Move(sKept, msVBA)
        End Try
    End Sub

    <Fact>
    Public Sub NewScriptNamesMustBeFileAndVisualBasicNames()
        ' Only inequality is asserted for the names with a slash or a space; what they are changed
        ' into is not checked.
        Assert.Equal("MyInd", FileNameFixup("MyInd"))
        Assert.NotEqual("My/Ind", FileNameFixup("My/Ind"))
        Assert.Equal("My_Ind2", CIDE.ScriptNameFix("My_Ind2"))
        Assert.NotEqual("My Ind", CIDE.ScriptNameFix("My Ind"))
        Dim oType As Type = Nothing
        Assert.True(CIDE.GetInstance().IsNETConstant("Math", oType))
        Assert.True(CIDE.IsNirvanaKeyword("enumVBAScriptType"))
        Assert.False(CIDE.IsNirvanaKeyword("MyInd"))
    End Sub

    <Fact>
    Public Sub CompileReportsTheFailingLineAndGoesToIt()
        Dim sDir As String = NewProject("BuildProj")
        Dim sMsg As String = ""
        File.WriteAllText(sDir & "\Good.txt", "#Indicator" & vbCrLf & vbCrLf & "Return 1.5" & vbCrLf)
        File.WriteAllText(sDir & "\Bad.txt", "#Indicator" & vbCrLf & vbCrLf & "Dim x As Single = 2" & vbCrLf & "Return NotDeclared + x" & vbCrLf)

        CIDE.GetInstance().ShowIDE(False)
        Dim oForm As frmIDE = CIDE.GetInstance().IDEForm
        Try
            ' Compile returns True even though Bad.txt fails; the failure comes back only as text
            ' in sMsg, which GetFailedFileVBAErrorMsg parses.
            Assert.True(CIDE.GetInstance().Compile(enuVBACompileProject.SpecificProject, "BuildProj", False, True, False, False, Date.MinValue, sMsg))
            Dim aoErrors() As CIDE.VBAErrorMsg = CIDE.GetFailedFileVBAErrorMsg(sMsg)
            Assert.Single(aoErrors)
            Assert.Equal("Bad.txt", aoErrors(0).sFileName)
            Assert.Equal(4, aoErrors(0).nLine)

            ' Double-clicking the error line in the Build tab opens the script on that line.
            oForm.txtBuild.SelectionStart = oForm.txtBuild.Text.IndexOf("FileName: Bad.txt") + 2
            ' ProcessErrorLine is not public, so it is found by reflection and given the Build
            ' text box, with the caret inside Bad.txt's error line.
            GetType(frmIDE).GetMethod("ProcessErrorLine", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oForm, New Object() {oForm.txtBuild})
            Assert.Contains("NotDeclared", oForm.moTextEditorControl.Text)
            Assert.Equal(3, oForm.moTextEditorControl.ActiveTextAreaControl.Caret.Line)

            File.Delete(sDir & "\Bad.txt")
            Assert.True(CIDE.GetInstance().Compile(enuVBACompileProject.SpecificProject, "BuildProj", False, True, False, False, Date.MinValue, sMsg))
            ' With Bad.txt deleted, a second compile of the same project leaves sMsg empty.
            Assert.Equal("", sMsg)
            Dim oResult As Object = Nothing
            ' The module is named "_mod" plus the script's file name, and the method takes the
            ' script's name. Good's body returns 1.5 as an Object.
            Assert.True(CIDE.GetInstance().GetCompiler("BuildProj").InvokeIntoAssembly("_modGood", "Good", False, New Object() {}, oResult))
            Assert.Equal(1.5, CDbl(oResult))
        Finally
            oForm.Hide()
        End Try
    End Sub

    <Fact>
    Public Sub OuterloopCompilesAScriptAndInvokesIt()
        ' The mark file is deleted first, so a pass can only come from this run's write of "ran".
        Dim sDir As String = msVBA & "\OmniPilot"
        Dim sMark As String = Path.Combine(Path.GetTempPath(), "omnipilot_mark.txt")
        Directory.CreateDirectory(sDir)
        If File.Exists(sMark) Then File.Delete(sMark)
        File.WriteAllText(sDir & "\Hello.txt", "#OmniPilot" & vbCrLf & "Public Sub Mark(ByVal sPath As String)" & vbCrLf & _
                          "    System.IO.File.WriteAllText(sPath, ""ran"")" & vbCrLf & "End Sub" & vbCrLf)

        ' goIDE is used only while a frmMain exists; the form is disposed in Finally after the
        ' script is deleted.
        Dim oMain As New OmniPilot2009.frmMain
        Try
            OmniPilot2009.modMain.goIDE.Compile(False, sDir & "\Hello.txt")
            Assert.True(OmniPilot2009.modMain.goIDE.Compiled)
            Assert.True(OmniPilot2009.modMain.goIDE.Invoke("_modHello", "Mark", New Object() {sMark}))
            Assert.Equal("ran", File.ReadAllText(sMark))
        Finally
            File.Delete(sDir & "\Hello.txt")
            oMain.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BuildSettingsAreSavedAndReloaded()
        ' The settings live in the INI_DB database under AppPath, in table INI_TABLE.
        Dim oIni As New BradaTia.CIni(BradaTia.modAppUtils.AppPath & "\" & OmniPilot2009.modMain.INI_DB, OmniPilot2009.modMain.INI_TABLE)
        Dim oMain As New OmniPilot2009.frmMain
        Try
            oIni.SaveData("BuildSettings", "PrettyFormat:Case", False)
            OmniPilot2009.modMain.goIDE.LoadBuildSettings()
            Assert.False(OmniPilot2009.modMain.goIDE.PrettyFormat)
            ' Stored True after loading False, so the False read back below can only come from
            ' SaveBuildSettings writing the loaded value, not from LoadData's default of True.
            oIni.SaveData("BuildSettings", "PrettyFormat:Case", True)
            OmniPilot2009.modMain.goIDE.SaveBuildSettings()
            Assert.False(CBool(oIni.LoadData("BuildSettings", "PrettyFormat:Case", True)))
        Finally
            oIni.Dispose()
            oMain.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub BuildSettingsDialogGivesBackWhatItShows()
        Dim oForm As New OmniPilot2009.frmBuildSettings
        Dim bDebug As Boolean, bStrict As Boolean, bPretty As Boolean
        Dim sReferences As String = "", sImports As String = ""
        ' The default references "System.dll,OTLanguage2009.dll" show as "System.dll" in
        ' txtDefaultReferences. GetValues gives back the user's own references and imports,
        ' "My.dll" and "My.Ns", not the defaults.
        oForm.Initialize(True, True, False, "System.dll,OTLanguage2009.dll", "My.dll", "System,ObroVia", "My.Ns")
        Assert.Equal("System.dll", oForm.txtDefaultReferences.Text)
        oForm.GetValues(bDebug, bStrict, bPretty, sReferences, sImports)
        Assert.True(bDebug)
        Assert.True(bStrict)
        Assert.False(bPretty)
        Assert.Equal("My.dll", sReferences)
        Assert.Equal("My.Ns", sImports)
        oForm.Dispose()
    End Sub

End Class
