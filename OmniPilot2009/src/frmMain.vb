Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' OmniPilot's window: the Build and Runtime Errors output of its scripts, and the Build menu
''' (compile all, build settings). Creating it creates the script compiler (goIDE).
''' </summary>
Public Class frmMain
    Inherits ObroVia.frmBase

    Friend Enum enuSwitchToTab As Integer
        enuBuild = 0
        enuRuntime = 1
    End Enum

    Private Const MAX_RUNTIME_MESSAGES As Integer = 100

    Friend WithEvents mnuMainMenu As MainMenu
    Friend WithEvents mnuBuild As MenuItem
    Friend WithEvents mnuBuildCompileAll As MenuItem
    Friend WithEvents mnuBuildSettings As MenuItem
    Friend WithEvents tabControl As TabControl
    Friend WithEvents tabBuild As TabPage
    Friend WithEvents tabRuntime As TabPage
    Friend WithEvents txtBuild As TextBox
    Friend WithEvents txtRuntimeErrors As TextBox
    Private mnRuntimeMessages As Integer

    ''' <summary>
    ''' The program's objects, handed to the scripts while the window is open.
    ''' </summary>
    Private moSignalWatch As IOTSignalWatch
    Private moWalkForward As IOTWalkForward

    Public Sub New()
        mnuBuildCompileAll = New MenuItem("Compile &All", AddressOf mnuBuildCompileAll_Click, Shortcut.CtrlB)
        mnuBuildSettings = New MenuItem("Build &Settings...", AddressOf mnuBuildSettings_Click)
        mnuBuild = New MenuItem("&Build", New MenuItem() {mnuBuildCompileAll, mnuBuildSettings})
        mnuMainMenu = New MainMenu(New MenuItem() {mnuBuild})
        txtBuild = New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
        txtRuntimeErrors = New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
        tabBuild = New TabPage("Build")
        tabRuntime = New TabPage("Runtime Errors")
        tabBuild.Controls.Add(txtBuild)
        tabRuntime.Controls.Add(txtRuntimeErrors)
        tabControl = New TabControl With {.Dock = DockStyle.Fill}
        tabControl.TabPages.AddRange(New TabPage() {tabBuild, tabRuntime})
        Controls.Add(tabControl)
        Menu = mnuMainMenu
        ClientSize = New Size(640, 240)
        Text = "OmniPilot"
        goIDE = New CIDEOuterloop(Me, Nothing, goScriptQueueControl, goScriptQueueOTEvents)
    End Sub

    ''' <summary>
    ''' The window opening tells the scripts the program started, with its objects (no brokerage).
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        moSignalWatch = CType(CreateObject("OT2009.CCtrlSignalWatch"), IOTSignalWatch)
        moWalkForward = CType(CreateObject("OT2009.CCtrlWalkforward"), IOTWalkForward)
        goOTEvents.RaiseOTStarted(moSignalWatch, moWalkForward, Nothing)
    End Sub

    ''' <summary>
    ''' The window closing takes the program's objects back from the scripts, and leaves the program open.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        goOTEvents.RaiseOTClosing(moSignalWatch, moWalkForward, Nothing, False)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("OmniPilot")
        mnuBuild.Text = TL("&Build")
        mnuBuildCompileAll.Text = TL("Compile &All")
        mnuBuildSettings.Text = TL("Build &Settings...")
        tabBuild.Text = TL("Build")
        tabRuntime.Text = TL("Runtime Errors")
    End Sub

    Friend Sub SwitchToTab(ByVal nTab As enuSwitchToTab)
        If nTab = enuSwitchToTab.enuRuntime Then tabControl.SelectedTab = tabRuntime Else tabControl.SelectedTab = tabBuild
    End Sub

    Friend Sub ShowBuildMessage(ByVal sMessage As String, ByVal bAppend As Boolean)
        txtBuild.Text = If(bAppend, txtBuild.Text, "") & sMessage
        txtBuild.Refresh()
    End Sub

    ''' <summary>
    ''' Scripts' runtime errors, from any thread; after 100 appended ones the rest are left out until
    ''' the next message that does not append.
    ''' </summary>
    Friend Sub ShowRuntimeMessage(ByVal sMessage As String, ByVal bAppend As Boolean)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String, Boolean)(AddressOf ShowRuntimeMessage), sMessage, bAppend)
            Exit Sub
        End If
        If Not bAppend Then
            mnRuntimeMessages = 0
            txtRuntimeErrors.Text = sMessage
        ElseIf mnRuntimeMessages < MAX_RUNTIME_MESSAGES Then
            mnRuntimeMessages += 1
            txtRuntimeErrors.AppendText(vbCrLf & sMessage)
        End If
    End Sub

    Private Sub mnuBuildCompileAll_Click(ByVal sender As Object, ByVal e As EventArgs)
        goIDE.CompileAll()
    End Sub

    Private Sub mnuBuildSettings_Click(ByVal sender As Object, ByVal e As EventArgs)
        goIDE.ShowBuildSettings()
    End Sub

End Class
