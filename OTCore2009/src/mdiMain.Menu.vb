Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The main window's menu: the items whose handlers mdiMain holds but that the designer lacks,
''' and the MainMenu built of the designer's top-level items, which the designer creates without
''' ever joining them.
''' </summary>
Partial Public Class mdiMain

    Public WithEvents mnuModeAuto As New MenuItem("&Auto")
    Public WithEvents mnuModeSimulation As New MenuItem("&Simulation")
    Public WithEvents mnuTools As New MenuItem("&Tools")
    Public WithEvents mnuToolsOptions As New MenuItem("&Options...")
    Public WithEvents mnuToolsInitRealtime As New MenuItem("Initialize &Realtime")
    Public WithEvents mnuToolsImportPriorSettings As New MenuItem("&Import Prior Settings")
    Public WithEvents mnuToolsRepairDB As New MenuItem("Re&pair Database...")
    Public WithEvents mnuWindowCascade As New MenuItem("&Cascade")
    Public WithEvents mnuWindowTileHorizontal As New MenuItem("Tile &Horizontal")
    Public WithEvents mnuWindowTileVertical As New MenuItem("Tile &Vertical")
    Public WithEvents mnuWindowArrangeAutomatically As New MenuItem("&Arrange Automatically")
    Public WithEvents mnuHelpSearch As New MenuItem("&Search")
    Public WithEvents mnuHelpWhatsNew As New MenuItem("&What's New")
    Public WithEvents mnuHelpQuickStart As New MenuItem("&Quick Start")
    Public WithEvents mnuHelpSystems As New MenuItem("S&ystems")
    Public WithEvents mnuHelpOmniScan As New MenuItem("&OmniScan")
    Public WithEvents mnuHelpOnlineNirvana As New MenuItem("&Home Page")
    Public WithEvents mnuHelpOnlineSignalWatch As New MenuItem("Signal&Watch")
    Public WithEvents mnuHelpOnlineNirvanaClub As New MenuItem("&Club")
    Public WithEvents mnuHelpOnlineTechSupport As New MenuItem("&Technical Support")
    Public WithEvents mnuHelpOnlineForum As New MenuItem("&Forum")
    Public WithEvents mnuHelpOnlineMessageCenter As New MenuItem("&Message Center")
    Public WithEvents mnuHelpRegistration As New MenuItem("&Registration...")
    Public WithEvents mnuViewFL As New MenuItem("&Focus List")

    ''' <summary>
    ''' Joins the items under their menus and gives the window its MainMenu: File, Mode, Tools,
    ''' Window, Strategy (captioned Miscellaneous), Help, and the hidden Debug and Test menus.
    ''' </summary>
    Private Sub BuildMainMenu()
        Me.Controls.Add(Me.sbStatus)
        sbMain.AutoSize = StatusBarPanelAutoSize.Contents
        mnuFileNew.Enabled = True
        mnuFile.MenuItems.AddRange(New MenuItem() {mnuFileNew, mnuFileOpen, mnuFileClose, mnuFileSep1, mnuFileToolbar, mnuFileExport, mnuFileStatusBar, mnuFileSep2, mnuFileExit})
        mnuModeAuto.RadioCheck = True
        mnuModeSimulation.RadioCheck = True
        mnuMode.MenuItems.AddRange(New MenuItem() {mnuModeAuto, mnuModeSimulation})
        mnuTools.MenuItems.AddRange(New MenuItem() {mnuToolsOptions, mnuToolsInitRealtime, mnuToolsImportPriorSettings, mnuToolsRepairDB, New MenuItem("-"), _
            mnuToolsIDE, mnuToolsOmniPilot, mnuToolsCriteriaLibrary, mnuToolsTradeCopierClient, mnuToolsTradeCopierServer, mnuToolsFolioFN})
        mnuWindows.MenuItems.AddRange(New MenuItem() {mnuWindowCascade, mnuWindowTileHorizontal, mnuWindowTileVertical, mnuWindowArrangeAutomatically, mnuSepFile6, mnuWindowCloseAll})
        mnuStrategy.MenuItems.AddRange(New MenuItem() {mnuStrategyFinder, mnuPatternEngine, mnuStrategyVoteProbe})
        mnuHelp.MenuItems.AddRange(New MenuItem() {mnuHelpContents, mnuHelpIndex, mnuHelpSearch, mnuSepFile3, mnuHelpWhatsNew, mnuHelpQuickStart, mnuHelpSystems, mnuHelpOmniScan, mnuSepFile4, _
            mnuHelpOnlineNirvana, mnuHelpOnlineSignalWatch, mnuHelpOnlineNirvanaClub, mnuHelpOnlineTechSupport, mnuHelpOnlineForum, mnuHelpOnlineMessageCenter, mnuSepFile0, mnuHelpRegistration, mnuHelpAbout})
        ' The Tools, Window and Strategy menus set their items' state in their Click handlers: they run
        ' as the menus open.
        AddHandler mnuTools.Popup, Sub(sender, e) mnuTools.PerformClick()
        AddHandler mnuStrategy.Popup, Sub(sender, e) mnuStrategy.PerformClick()
        AddHandler mnuWindows.Popup, Sub(sender, e) mnuWindows.PerformClick()
        mnuDebug.Visible = False
        mnuTest.Visible = False
        Me.Menu = New MainMenu(New MenuItem() {mnuFile, mnuMode, mnuTools, mnuWindows, mnuStrategy, mnuHelp, mnuDebug, mnuTest})
        ShowMode(BradaTia.goGlobals.Mode)
        If BradaTia.goOTProcessCallback IsNot Nothing Then AddHandler BradaTia.goOTProcessCallback.ModeChanged, AddressOf ShowMode
    End Sub

    ''' <summary>
    ''' Checks the Mode menu's item of nMode.
    ''' </summary>
    Private Sub ShowMode(ByVal nMode As enuMode)
        mnuModeAuto.Checked = (nMode = enuMode.eAuto)
        mnuModeSimulation.Checked = (nMode = enuMode.eSim)
    End Sub

End Class
