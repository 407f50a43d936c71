<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mdiMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents picSplash As System.Windows.Forms.PictureBox
    Friend WithEvents mnuExportWeek As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExport As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExportCurrentProject As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugSaveSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugSep3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugDetail As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugLevel257 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugLevelOff As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugShowVariable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugDebuggingLevel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugMoveToMouse As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugSpy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugCheckIntegrity As System.Windows.Forms.MenuItem
    Friend WithEvents Loading As System.Windows.Forms.ImageList
    Friend WithEvents tmrGame As System.Windows.Forms.Timer
    Friend WithEvents tmrSimulationMode As System.Windows.Forms.Timer
    Friend WithEvents mnuTestShowVariables As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestTimeline As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestShowOTDB As System.Windows.Forms.MenuItem
    Friend WithEvents tmrTesting As System.Windows.Forms.Timer
    Friend WithEvents mnuTestGetKey As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestSetKey As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTestBulkRowCommit As System.Windows.Forms.MenuItem
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuTest As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAppImportContent As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugMaxROIM As System.Windows.Forms.MenuItem
    Friend WithEvents imlKeywordIcons As System.Windows.Forms.ImageList
    Friend WithEvents mnuFileSaveAttachments As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileAttachDocument As System.Windows.Forms.MenuItem
    Friend WithEvents tmrProcessSymbol As System.Windows.Forms.Timer
    Friend WithEvents tmrAnimation As System.Windows.Forms.Timer
    Friend WithEvents tmrProcessCmds As System.Windows.Forms.Timer
    Friend WithEvents mnuSepFile6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowCloseAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugShowPatternStepState As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugQuickFixDBInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugFixDBInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugMergeUsers As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents mnuStrategy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStrategyFinder As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugSimulate As System.Windows.Forms.MenuItem
    Friend WithEvents tmrPeriodicTasks As System.Windows.Forms.Timer
    Friend WithEvents mnuStrategyRiskPromptness As System.Windows.Forms.MenuItem
    Friend WithEvents LocalFiles As System.Windows.Forms.ImageList
    Friend WithEvents tmrTestVisibleDelay As System.Windows.Forms.Timer
    Friend WithEvents mnuDebugProcessSymbol As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDebugExportSimulation As System.Windows.Forms.MenuItem

    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Public WithEvents mnuStrategyActions As System.Windows.Forms.MenuItem
    Public WithEvents mnuTaskMorph As System.Windows.Forms.MenuItem
    Public WithEvents mnuTaskForecast As System.Windows.Forms.MenuItem
    Public WithEvents mnuImportSpreadsheet As System.Windows.Forms.MenuItem
    Public WithEvents mnuImport As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportChart As System.Windows.Forms.MenuItem
    Public WithEvents mnuExportToExcel As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExport As System.Windows.Forms.MenuItem
    Public WithEvents sbStatus As System.Windows.Forms.StatusBar
    Public WithEvents tmrStats As System.Windows.Forms.Timer
    Public WithEvents mnuFile As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSep1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileClose As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileCloseProject As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileDelete As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileToolbar As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileStatusBar As System.Windows.Forms.MenuItem
    Public WithEvents mnuToolbarSep As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileAddToFavorites As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSep2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFilePageSetup As System.Windows.Forms.MenuItem
    Public WithEvents mnuFilePrint As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSep3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileRecord As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewIcons As System.Windows.Forms.MenuItem
    Public WithEvents mnuView As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewNavBar As System.Windows.Forms.MenuItem
    Public WithEvents mnuNavBarOptionSep As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowScreen640 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowScreen800 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowScreen1024 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindows As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowsCascade As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowsTileH As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowsTileV As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowSep17 As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimePauseResume As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeSetPauseResume As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeStartTime As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeSep41 As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeZoomIn As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeZoomOut As System.Windows.Forms.MenuItem
    Public WithEvents mnuTimeSep42 As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpContents As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpIndex As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepFile0 As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpWWWDemos As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpWWWSearch As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepFile4 As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Public WithEvents mnuView0 As System.Windows.Forms.MenuItem
    Public WithEvents mnuView2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuView1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowScreen1152 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowSep16 As System.Windows.Forms.MenuItem
    Public WithEvents mnuMode As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportSeparator1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportRecalcProjects As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportTest As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSb1Divider As System.Windows.Forms.MenuItem
    Public WithEvents mnuExportTest As System.Windows.Forms.MenuItem
    Public WithEvents mnuExportSep41 As System.Windows.Forms.MenuItem
    Public WithEvents mnuExportRecalcProjects As System.Windows.Forms.MenuItem
    Public WithEvents mnuExportOTDB As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileContents As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSeparatorBeforeShortcuts As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileShortcutsSeparator As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepFile2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewstylestrategy As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSb2Divider As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewObjectivesByStrategy As System.Windows.Forms.MenuItem
    Public WithEvents mnuMapsObjectivesByActivity As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewTActs As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewAssignmentsByTActivity As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpHelp As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepFile3 As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewCommands As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewCustom As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewResize As System.Windows.Forms.MenuItem
    Public WithEvents rbViewMostRecent As System.Windows.Forms.RadioButton
    Public WithEvents mnuViewSep48 As System.Windows.Forms.MenuItem
    Public WithEvents mnuView4 As System.Windows.Forms.MenuItem
    Public WithEvents mnuView5 As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewPanCenter As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewPanEnd As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowSep15 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowsGraph As System.Windows.Forms.MenuItem
    Public WithEvents mnuSepFile1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuHelpProductInfo As System.Windows.Forms.MenuItem
    Public WithEvents sbMain As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbTimeLeft As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbTimeEnd As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbTimeStart As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbyrwk As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbKpiStatus As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbKpiClassificationLeft As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbKpiClassificationCenter As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbKpiClassificationRight As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbStatusMessage As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbGeneralInfo As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbProject2 As System.Windows.Forms.StatusBarPanel
    Public WithEvents sbProject1 As System.Windows.Forms.StatusBarPanel
    Public WithEvents mnuViewCurrent As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportCurrentProject As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportCurrentProjectToAccess As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportCurrentProjectToExcel As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportCurrentProjectSchedule As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebug As System.Windows.Forms.MenuItem
    Public WithEvents mnuPatternEngine As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowSep14 As System.Windows.Forms.MenuItem
    Public WithEvents mnuWindowScreen1280 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportNames As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportTransaction As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebugSimulate2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebugEndSim As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebugPause As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebugDisplayCommands As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebugSep As System.Windows.Forms.MenuItem
    Public WithEvents mnuDebugExecuteCommand As System.Windows.Forms.MenuItem
    Public WithEvents mnuToolsReconcileActivityAudits As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSbDivider As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSbSep2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSbSep1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileSbDivider2 As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileStatusBarSeparator As System.Windows.Forms.MenuItem
    Public WithEvents mnuViewNavBarSep1 As System.Windows.Forms.MenuItem
    Public WithEvents mnuExportRAWAssn As System.Windows.Forms.MenuItem
    Public WithEvents mnuFileExportCurrentProjectToTetra As System.Windows.Forms.MenuItem
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mdiMain))
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileClose = New System.Windows.Forms.MenuItem
        Me.mnuFileCloseProject = New System.Windows.Forms.MenuItem
        Me.mnuFileDelete = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuFileExportChart = New System.Windows.Forms.MenuItem
        Me.mnuFileRecord = New System.Windows.Forms.MenuItem
        Me.mnuFileSep1 = New System.Windows.Forms.MenuItem
        Me.mnuImport = New System.Windows.Forms.MenuItem
        Me.mnuFileExport = New System.Windows.Forms.MenuItem
        Me.mnuExport = New System.Windows.Forms.MenuItem
        Me.mnuImportSpreadsheet = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveAttachments = New System.Windows.Forms.MenuItem
        Me.mnuFileAttachDocument = New System.Windows.Forms.MenuItem
        Me.mnuAppImportContent = New System.Windows.Forms.MenuItem
        Me.mnuFileExportCurrentProject = New System.Windows.Forms.MenuItem
        Me.mnuFileExportNames = New System.Windows.Forms.MenuItem
        Me.mnuExportOTDB = New System.Windows.Forms.MenuItem
        Me.mnuExportSep41 = New System.Windows.Forms.MenuItem
        Me.mnuExportRecalcProjects = New System.Windows.Forms.MenuItem
        Me.mnuFileExportSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuFileExportRecalcProjects = New System.Windows.Forms.MenuItem
        Me.mnuFileExportTest = New System.Windows.Forms.MenuItem
        Me.mnuExportTest = New System.Windows.Forms.MenuItem
        Me.mnuFileExportCurrentProjectToExcel = New System.Windows.Forms.MenuItem
        Me.mnuExportToExcel = New System.Windows.Forms.MenuItem
        Me.mnuFileExportCurrentProjectToAccess = New System.Windows.Forms.MenuItem
        Me.mnuFileExportCurrentProjectToTetra = New System.Windows.Forms.MenuItem
        Me.mnuFileExportCurrentProjectSchedule = New System.Windows.Forms.MenuItem
        Me.mnuFileExportTransaction = New System.Windows.Forms.MenuItem
        Me.mnuExportRAWAssn = New System.Windows.Forms.MenuItem
        Me.mnuExportWeek = New System.Windows.Forms.MenuItem
        Me.mnuFileSep2 = New System.Windows.Forms.MenuItem
        Me.mnuFilePageSetup = New System.Windows.Forms.MenuItem
        Me.mnuFilePrint = New System.Windows.Forms.MenuItem
        Me.mnuSepFile0 = New System.Windows.Forms.MenuItem
        Me.mnuFileShortcutsSeparator = New System.Windows.Forms.MenuItem
        Me.mnuFileAddToFavorites = New System.Windows.Forms.MenuItem
        Me.mnuFileSeparatorBeforeShortcuts = New System.Windows.Forms.MenuItem
        Me.mnuFileToolbar = New System.Windows.Forms.MenuItem
        Me.mnuToolbarSep = New System.Windows.Forms.MenuItem
        Me.mnuFileStatusBar = New System.Windows.Forms.MenuItem
        Me.mnuFileStatusBarSeparator = New System.Windows.Forms.MenuItem
        Me.mnuViewIcons = New System.Windows.Forms.MenuItem
        Me.mnuViewNavBar = New System.Windows.Forms.MenuItem
        Me.mnuNavBarOptionSep = New System.Windows.Forms.MenuItem
        Me.mnuViewNavBarSep1 = New System.Windows.Forms.MenuItem
        Me.mnuWindowCloseAll = New System.Windows.Forms.MenuItem
        Me.mnuSepFile6 = New System.Windows.Forms.MenuItem
        Me.mnuWindowScreen640 = New System.Windows.Forms.MenuItem
        Me.mnuWindowScreen800 = New System.Windows.Forms.MenuItem
        Me.mnuWindowScreen1024 = New System.Windows.Forms.MenuItem
        Me.mnuWindowScreen1280 = New System.Windows.Forms.MenuItem
        Me.mnuWindows = New System.Windows.Forms.MenuItem
        Me.mnuWindowsCascade = New System.Windows.Forms.MenuItem
        Me.mnuWindowsTileH = New System.Windows.Forms.MenuItem
        Me.mnuWindowsTileV = New System.Windows.Forms.MenuItem
        Me.mnuWindowSep17 = New System.Windows.Forms.MenuItem
        Me.mnuTimePauseResume = New System.Windows.Forms.MenuItem
        Me.mnuTimeSetPauseResume = New System.Windows.Forms.MenuItem
        Me.mnuTimeStartTime = New System.Windows.Forms.MenuItem
        Me.mnuTimeSep41 = New System.Windows.Forms.MenuItem
        Me.mnuTimeZoomIn = New System.Windows.Forms.MenuItem
        Me.mnuTimeZoomOut = New System.Windows.Forms.MenuItem
        Me.mnuTimeSep42 = New System.Windows.Forms.MenuItem
        Me.mnuFileContents = New System.Windows.Forms.MenuItem
        Me.mnuHelpContents = New System.Windows.Forms.MenuItem
        Me.mnuHelpIndex = New System.Windows.Forms.MenuItem
        Me.mnuSepFile3 = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpHelp = New System.Windows.Forms.MenuItem
        Me.mnuHelpWWWDemos = New System.Windows.Forms.MenuItem
        Me.mnuHelpWWWSearch = New System.Windows.Forms.MenuItem
        Me.mnuSepFile4 = New System.Windows.Forms.MenuItem
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem
        Me.sbStatus = New System.Windows.Forms.StatusBar
        Me.sbMain = New System.Windows.Forms.StatusBarPanel
        Me.sbTimeLeft = New System.Windows.Forms.StatusBarPanel
        Me.sbTimeEnd = New System.Windows.Forms.StatusBarPanel
        Me.sbTimeStart = New System.Windows.Forms.StatusBarPanel
        Me.sbyrwk = New System.Windows.Forms.StatusBarPanel
        Me.sbKpiStatus = New System.Windows.Forms.StatusBarPanel
        Me.sbKpiClassificationLeft = New System.Windows.Forms.StatusBarPanel
        Me.sbKpiClassificationCenter = New System.Windows.Forms.StatusBarPanel
        Me.sbKpiClassificationRight = New System.Windows.Forms.StatusBarPanel
        Me.sbGeneralInfo = New System.Windows.Forms.StatusBarPanel
        Me.sbStatusMessage = New System.Windows.Forms.StatusBarPanel
        Me.sbProject2 = New System.Windows.Forms.StatusBarPanel
        Me.sbProject1 = New System.Windows.Forms.StatusBarPanel
        Me.mnuView0 = New System.Windows.Forms.MenuItem
        Me.mnuView1 = New System.Windows.Forms.MenuItem
        Me.mnuViewstylestrategy = New System.Windows.Forms.MenuItem
        Me.mnuView2 = New System.Windows.Forms.MenuItem
        Me.mnuViewObjectivesByStrategy = New System.Windows.Forms.MenuItem
        Me.mnuMapsObjectivesByActivity = New System.Windows.Forms.MenuItem
        Me.mnuViewTActs = New System.Windows.Forms.MenuItem
        Me.mnuViewAssignmentsByTActivity = New System.Windows.Forms.MenuItem
        Me.mnuWindowScreen1152 = New System.Windows.Forms.MenuItem
        Me.mnuWindowSep16 = New System.Windows.Forms.MenuItem
        Me.mnuViewCommands = New System.Windows.Forms.MenuItem
        Me.mnuViewCustom = New System.Windows.Forms.MenuItem
        Me.mnuViewResize = New System.Windows.Forms.MenuItem
        Me.rbViewMostRecent = New System.Windows.Forms.RadioButton
        Me.mnuViewSep48 = New System.Windows.Forms.MenuItem
        Me.mnuView4 = New System.Windows.Forms.MenuItem
        Me.mnuView5 = New System.Windows.Forms.MenuItem
        Me.mnuViewPanCenter = New System.Windows.Forms.MenuItem
        Me.mnuViewPanEnd = New System.Windows.Forms.MenuItem
        Me.mnuWindowSep15 = New System.Windows.Forms.MenuItem
        Me.mnuWindowsGraph = New System.Windows.Forms.MenuItem
        Me.mnuWindowSep14 = New System.Windows.Forms.MenuItem
        Me.mnuToolsReconcileActivityAudits = New System.Windows.Forms.MenuItem
        Me.mnuFileSbDivider = New System.Windows.Forms.MenuItem
        Me.mnuFileSbSep2 = New System.Windows.Forms.MenuItem
        Me.mnuFileSbSep1 = New System.Windows.Forms.MenuItem
        Me.mnuFileSbDivider2 = New System.Windows.Forms.MenuItem
        Me.mnuFileSb1Divider = New System.Windows.Forms.MenuItem
        Me.mnuFileSb2Divider = New System.Windows.Forms.MenuItem
        Me.mnuStrategy = New System.Windows.Forms.MenuItem
        Me.mnuStrategyActions = New System.Windows.Forms.MenuItem
        Me.mnuMode = New System.Windows.Forms.MenuItem
        Me.mnuDebug = New System.Windows.Forms.MenuItem
        Me.mnuPatternEngine = New System.Windows.Forms.MenuItem
        Me.mnuTaskMorph = New System.Windows.Forms.MenuItem
        Me.mnuTaskForecast = New System.Windows.Forms.MenuItem
        Me.tmrStats = New System.Windows.Forms.Timer(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuWindowScreen = New System.Windows.Forms.MenuItem
        Me.OtherIcons22 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuHelpProductInfo = New System.Windows.Forms.MenuItem
        Me.tmrGame = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSimulationMode = New System.Windows.Forms.Timer(Me.components)
        Me.mnuDebugDebuggingLevel = New System.Windows.Forms.MenuItem
        Me.mnuDebugQuickFixDBInfo = New System.Windows.Forms.MenuItem
        Me.mnuDebugFixDBInfo = New System.Windows.Forms.MenuItem
        Me.mnuDebugSep1 = New System.Windows.Forms.MenuItem
        Me.mnuDebugCheckIntegrity = New System.Windows.Forms.MenuItem
        Me.mnuDebugMergeUsers = New System.Windows.Forms.MenuItem
        Me.mnuDebugExecuteCommand = New System.Windows.Forms.MenuItem
        Me.mnuDebugShowVariable = New System.Windows.Forms.MenuItem
        Me.mnuTest = New System.Windows.Forms.MenuItem
        Me.mnuTestGetKey = New System.Windows.Forms.MenuItem
        Me.mnuTestSetKey = New System.Windows.Forms.MenuItem
        Me.mnuTestBulkRowCommit = New System.Windows.Forms.MenuItem
        Me.mnuTestTimeline = New System.Windows.Forms.MenuItem
        Me.mnuTestShowVariables = New System.Windows.Forms.MenuItem
        Me.mnuTestShowOTDB = New System.Windows.Forms.MenuItem
        Me.mnuDebugSpy = New System.Windows.Forms.MenuItem
        Me.mnuDebugSimulate2 = New System.Windows.Forms.MenuItem
        Me.mnuDebugSimulate = New System.Windows.Forms.MenuItem
        Me.mnuDebugEndSim = New System.Windows.Forms.MenuItem
        Me.mnuDebugDisplayCommands = New System.Windows.Forms.MenuItem
        Me.mnuDebugMaxROIM = New System.Windows.Forms.MenuItem
        Me.mnuDebugShowPatternStepState = New System.Windows.Forms.MenuItem
        Me.mnuDebugProcessSymbol = New System.Windows.Forms.MenuItem
        Me.mnuDebugSim = New System.Windows.Forms.MenuItem
        Me.mnuDebugExportSimulation = New System.Windows.Forms.MenuItem
        Me.tmrProcessSymbol = New System.Windows.Forms.Timer(Me.components)
        Me.tmrAnimation = New System.Windows.Forms.Timer(Me.components)
        Me.tmrProcessCmds = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPeriodicTasks = New System.Windows.Forms.Timer(Me.components)
        Me.rtbLog = New System.Windows.Forms.RichTextBox
        Me.picSplash = New System.Windows.Forms.PictureBox
        Me.Loading = New System.Windows.Forms.ImageList(Me.components)
        Me.imlKeywordIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuStrategyFinder = New System.Windows.Forms.MenuItem
        Me.mnuStrategyRiskPromptness = New System.Windows.Forms.MenuItem
        Me.LocalFiles = New System.Windows.Forms.ImageList(Me.components)
        Me.tmrTestVisibleDelay = New System.Windows.Forms.Timer(Me.components)
        CType(Me.sbMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbTimeLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbTimeEnd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbTimeStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbyrwk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbKpiStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbKpiClassificationLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbKpiClassificationCenter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbKpiClassificationRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbGeneralInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbStatusMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbProject2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbProject1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSplash, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Enabled = False
        Me.mnuFileNew.Index = -1
        Me.mnuFileNew.Text = "New"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = -1
        Me.mnuFileOpen.Text = "Open"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Enabled = False
        Me.mnuFileClose.Index = -1
        Me.mnuFileClose.Text = "Close"
        '
        'mnuFileCloseProject
        '
        Me.mnuFileCloseProject.Enabled = False
        Me.mnuFileCloseProject.Index = -1
        Me.mnuFileCloseProject.Text = "Close Project"
        '
        'mnuFileDelete
        '
        Me.mnuFileDelete.Enabled = False
        Me.mnuFileDelete.Index = -1
        Me.mnuFileDelete.Text = "Delete"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Enabled = False
        Me.mnuFileSaveAs.Index = -1
        Me.mnuFileSaveAs.Text = "Save As"
        '
        'mnuFileExportChart
        '
        Me.mnuFileExportChart.Index = -1
        Me.mnuFileExportChart.Text = "Export Chart"
        '
        'mnuFileRecord
        '
        Me.mnuFileRecord.Index = -1
        Me.mnuFileRecord.Text = "Record Pane State-Changes"
        '
        'mnuFileSep1
        '
        Me.mnuFileSep1.Index = -1
        Me.mnuFileSep1.Text = "-"
        '
        'mnuImport
        '
        Me.mnuImport.Index = -1
        Me.mnuImport.Text = "&Import"
        '
        'mnuFileExport
        '
        Me.mnuFileExport.Index = -1
        Me.mnuFileExport.Text = "Report"
        '
        'mnuExport
        '
        Me.mnuExport.Index = -1
        Me.mnuExport.Text = "&Export"
        '
        'mnuImportSpreadsheet
        '
        Me.mnuImportSpreadsheet.Index = -1
        Me.mnuImportSpreadsheet.Text = "Spreadsheet"
        '
        'mnuFileSaveAttachments
        '
        Me.mnuFileSaveAttachments.Index = -1
        Me.mnuFileSaveAttachments.Text = "Save Attachments"
        '
        'mnuFileAttachDocument
        '
        Me.mnuFileAttachDocument.Index = -1
        Me.mnuFileAttachDocument.Text = "Attach Document"
        '
        'mnuAppImportContent
        '
        Me.mnuAppImportContent.Index = -1
        Me.mnuAppImportContent.Text = "Application Content"
        '
        'mnuFileExportCurrentProject
        '
        Me.mnuFileExportCurrentProject.Enabled = False
        Me.mnuFileExportCurrentProject.Index = -1
        Me.mnuFileExportCurrentProject.Text = "Export"
        '
        'mnuFileExportNames
        '
        Me.mnuFileExportNames.Index = -1
        Me.mnuFileExportNames.Text = "Strategies And Activities"
        '
        'mnuExportOTDB
        '
        Me.mnuExportOTDB.Index = -1
        Me.mnuExportOTDB.Text = "Application Content"
        '
        'mnuExportSep41
        '
        Me.mnuExportSep41.Index = -1
        Me.mnuExportSep41.Text = "-"
        '
        'mnuExportRecalcProjects
        '
        Me.mnuExportRecalcProjects.Index = -1
        Me.mnuExportRecalcProjects.Text = "&Recalculate Projects"
        '
        'mnuFileExportSeparator1
        '
        Me.mnuFileExportSeparator1.Index = -1
        Me.mnuFileExportSeparator1.Text = "-"
        '
        'mnuFileExportRecalcProjects
        '
        Me.mnuFileExportRecalcProjects.Index = -1
        Me.mnuFileExportRecalcProjects.Text = "Recalculate Projects"
        '
        'mnuFileExportTest
        '
        Me.mnuFileExportTest.Index = -1
        Me.mnuFileExportTest.Text = "Test"
        '
        'mnuExportTest
        '
        Me.mnuExportTest.Index = -1
        Me.mnuExportTest.Text = "&Test"
        '
        'mnuFileExportCurrentProjectToExcel
        '
        Me.mnuFileExportCurrentProjectToExcel.Index = -1
        Me.mnuFileExportCurrentProjectToExcel.Text = "Export Current Project To Excel"
        '
        'mnuExportToExcel
        '
        Me.mnuExportToExcel.Enabled = False
        Me.mnuExportToExcel.Index = -1
        Me.mnuExportToExcel.Text = "Export To E&xcel"
        '
        'mnuFileExportCurrentProjectToAccess
        '
        Me.mnuFileExportCurrentProjectToAccess.Index = -1
        Me.mnuFileExportCurrentProjectToAccess.Text = "Export Current Project To Access"
        '
        'mnuFileExportCurrentProjectToTetra
        '
        Me.mnuFileExportCurrentProjectToTetra.Enabled = False
        Me.mnuFileExportCurrentProjectToTetra.Index = -1
        Me.mnuFileExportCurrentProjectToTetra.Text = "Export Current Project To Tetra"
        '
        'mnuFileExportCurrentProjectSchedule
        '
        Me.mnuFileExportCurrentProjectSchedule.Index = -1
        Me.mnuFileExportCurrentProjectSchedule.Text = "Export Current Project Schedule"
        '
        'mnuFileExportTransaction
        '
        Me.mnuFileExportTransaction.Index = -1
        Me.mnuFileExportTransaction.Text = "Export Transactions"
        '
        'mnuExportRAWAssn
        '
        Me.mnuExportRAWAssn.Index = -1
        Me.mnuExportRAWAssn.Text = "Assignments"
        '
        'mnuExportWeek
        '
        Me.mnuExportWeek.Index = -1
        Me.mnuExportWeek.Text = "Pflegeleicht Export"
        '
        'mnuFileSep2
        '
        Me.mnuFileSep2.Index = -1
        Me.mnuFileSep2.Text = "-"
        '
        'mnuFilePageSetup
        '
        Me.mnuFilePageSetup.Index = -1
        Me.mnuFilePageSetup.Text = "Page Set&up..."
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Index = -1
        Me.mnuFilePrint.Text = "&Print..."
        '
        'mnuSepFile0
        '
        Me.mnuSepFile0.Index = -1
        Me.mnuSepFile0.Text = "-"
        '
        'mnuFileShortcutsSeparator
        '
        Me.mnuFileShortcutsSeparator.Index = -1
        Me.mnuFileShortcutsSeparator.Text = "-"
        '
        'mnuFileAddToFavorites
        '
        Me.mnuFileAddToFavorites.Index = -1
        Me.mnuFileAddToFavorites.Text = "Add to Favorites..."
        '
        'mnuFileSeparatorBeforeShortcuts
        '
        Me.mnuFileSeparatorBeforeShortcuts.Index = -1
        Me.mnuFileSeparatorBeforeShortcuts.Text = "-"
        '
        'mnuFileToolbar
        '
        Me.mnuFileToolbar.Index = -1
        Me.mnuFileToolbar.Text = "Tool&bar"
        '
        'mnuToolbarSep
        '
        Me.mnuToolbarSep.Index = -1
        Me.mnuToolbarSep.Text = "-"
        '
        'mnuFileStatusBar
        '
        Me.mnuFileStatusBar.Index = -1
        Me.mnuFileStatusBar.Text = "Status Bar"
        '
        'mnuFileStatusBarSeparator
        '
        Me.mnuFileStatusBarSeparator.Index = -1
        Me.mnuFileStatusBarSeparator.Text = "-"
        '
        'mnuViewIcons
        '
        Me.mnuViewIcons.Index = -1
        Me.mnuViewIcons.Text = "Icon Threshold"
        '
        'mnuViewNavBar
        '
        Me.mnuViewNavBar.Index = -1
        Me.mnuViewNavBar.Text = "NavBar"
        '
        'mnuNavBarOptionSep
        '
        Me.mnuNavBarOptionSep.Index = -1
        Me.mnuNavBarOptionSep.Text = "-"
        '
        'mnuViewNavBarSep1
        '
        Me.mnuViewNavBarSep1.Index = -1
        Me.mnuViewNavBarSep1.Text = "-"
        '
        'mnuWindowCloseAll
        '
        Me.mnuWindowCloseAll.Index = -1
        Me.mnuWindowCloseAll.Text = "Close All"
        '
        'mnuSepFile6
        '
        Me.mnuSepFile6.Index = -1
        Me.mnuSepFile6.Text = "-"
        '
        'mnuWindowScreen640
        '
        Me.mnuWindowScreen640.Index = -1
        Me.mnuWindowScreen640.Text = "640 x 480"
        '
        'mnuWindowScreen800
        '
        Me.mnuWindowScreen800.Index = -1
        Me.mnuWindowScreen800.Text = "800 x 600"
        '
        'mnuWindowScreen1024
        '
        Me.mnuWindowScreen1024.Index = -1
        Me.mnuWindowScreen1024.Text = "1024 x 768"
        '
        'mnuWindowScreen1280
        '
        Me.mnuWindowScreen1280.Index = -1
        Me.mnuWindowScreen1280.Text = "1280 x 1024"
        '
        'mnuWindows
        '
        Me.mnuWindows.Enabled = False
        Me.mnuWindows.Index = -1
        Me.mnuWindows.MdiList = True
        Me.mnuWindows.Text = "&Window"
        '
        'mnuWindowsCascade
        '
        Me.mnuWindowsCascade.Index = -1
        Me.mnuWindowsCascade.Text = "Cascade"
        '
        'mnuWindowsTileH
        '
        Me.mnuWindowsTileH.Index = -1
        Me.mnuWindowsTileH.Text = "Tile Horizontal"
        '
        'mnuWindowsTileV
        '
        Me.mnuWindowsTileV.Index = -1
        Me.mnuWindowsTileV.Text = "Tile Vertical"
        '
        'mnuWindowSep17
        '
        Me.mnuWindowSep17.Index = -1
        Me.mnuWindowSep17.Text = "-"
        '
        'mnuTimePauseResume
        '
        Me.mnuTimePauseResume.Index = -1
        Me.mnuTimePauseResume.Text = "Pause/Resume"
        '
        'mnuTimeSetPauseResume
        '
        Me.mnuTimeSetPauseResume.Index = -1
        Me.mnuTimeSetPauseResume.Text = "&Set Pause Time/Repeat Count..."
        '
        'mnuTimeStartTime
        '
        Me.mnuTimeStartTime.Index = -1
        Me.mnuTimeStartTime.Text = "Set Start Time..."
        '
        'mnuTimeSep41
        '
        Me.mnuTimeSep41.Index = -1
        Me.mnuTimeSep41.Text = "-"
        '
        'mnuTimeZoomIn
        '
        Me.mnuTimeZoomIn.Index = -1
        Me.mnuTimeZoomIn.Text = "Zoom In"
        '
        'mnuTimeZoomOut
        '
        Me.mnuTimeZoomOut.Index = -1
        Me.mnuTimeZoomOut.Text = "Zoom Out"
        '
        'mnuTimeSep42
        '
        Me.mnuTimeSep42.Index = -1
        Me.mnuTimeSep42.Text = "-"
        '
        'mnuFileContents
        '
        Me.mnuFileContents.Index = -1
        Me.mnuFileContents.Text = "Contents"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Index = -1
        Me.mnuHelpContents.Text = "&Contents"
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Index = -1
        Me.mnuHelpIndex.Text = "&Index"
        '
        'mnuSepFile3
        '
        Me.mnuSepFile3.Index = -1
        Me.mnuSepFile3.Text = "-"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = -1
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpHelp
        '
        Me.mnuHelpHelp.Index = -1
        Me.mnuHelpHelp.Text = "&Using Help"
        '
        'mnuHelpWWWDemos
        '
        Me.mnuHelpWWWDemos.Index = -1
        Me.mnuHelpWWWDemos.Text = "&Demos"
        '
        'mnuHelpWWWSearch
        '
        Me.mnuHelpWWWSearch.Index = -1
        Me.mnuHelpWWWSearch.Text = "&Search"
        '
        'mnuSepFile4
        '
        Me.mnuSepFile4.Index = -1
        Me.mnuSepFile4.Text = "-"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = -1
        Me.mnuHelpAbout.Text = "&About..."
        '
        'sbStatus
        '
        Me.sbStatus.Location = New System.Drawing.Point(0, 558)
        Me.sbStatus.Name = "sbStatus"
        Me.sbStatus.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbMain, Me.sbTimeLeft, Me.sbTimeEnd, Me.sbTimeStart, Me.sbyrwk, Me.sbKpiStatus, Me.sbKpiClassificationLeft, Me.sbKpiClassificationCenter, Me.sbKpiClassificationRight, Me.sbGeneralInfo, Me.sbStatusMessage, Me.sbProject2, Me.sbProject1})
        Me.sbStatus.ShowPanels = True
        Me.sbStatus.Size = New System.Drawing.Size(1018, 20)
        Me.sbStatus.Visible = False
        '
        'sbMain
        '
        Me.sbMain.Name = "sbMain"
        Me.sbMain.Text = "Ready"
        Me.sbMain.Width = 5
        '
        'sbTimeLeft
        '
        Me.sbTimeLeft.Name = "sbTimeLeft"
        Me.sbTimeLeft.Text = "0 d"
        Me.sbTimeLeft.Width = 60
        '
        'sbTimeEnd
        '
        Me.sbTimeEnd.Name = "sbTimeEnd"
        Me.sbTimeEnd.Text = "None"
        Me.sbTimeEnd.Width = 5
        '
        'sbTimeStart
        '
        Me.sbTimeStart.Name = "sbTimeStart"
        Me.sbTimeStart.Text = "None"
        Me.sbTimeStart.Width = 5
        '
        'sbyrwk
        '
        Me.sbyrwk.Name = "sbyrwk"
        Me.sbyrwk.Text = "0000-00"
        Me.sbyrwk.Width = 55
        '
        'sbKpiStatus
        '
        Me.sbKpiStatus.Icon = CType(resources.GetObject("sbKpiStatus.Icon"), System.Drawing.Icon)
        Me.sbKpiStatus.Name = "sbKpiStatus"
        Me.sbKpiStatus.Width = 5
        '
        'sbKpiClassificationLeft
        '
        Me.sbKpiClassificationLeft.Icon = CType(resources.GetObject("sbKpiClassificationLeft.Icon"), System.Drawing.Icon)
        Me.sbKpiClassificationLeft.Name = "sbKpiClassificationLeft"
        Me.sbKpiClassificationLeft.Width = 5
        '
        'sbKpiClassificationCenter
        '
        Me.sbKpiClassificationCenter.Icon = CType(resources.GetObject("sbKpiClassificationCenter.Icon"), System.Drawing.Icon)
        Me.sbKpiClassificationCenter.Name = "sbKpiClassificationCenter"
        Me.sbKpiClassificationCenter.Width = 5
        '
        'sbKpiClassificationRight
        '
        Me.sbKpiClassificationRight.Icon = CType(resources.GetObject("sbKpiClassificationRight.Icon"), System.Drawing.Icon)
        Me.sbKpiClassificationRight.Name = "sbKpiClassificationRight"
        Me.sbKpiClassificationRight.Width = 5
        '
        'sbGeneralInfo
        '
        Me.sbGeneralInfo.Name = "sbGeneralInfo"
        '
        'sbStatusMessage
        '
        Me.sbStatusMessage.Name = "sbStatusMessage"
        Me.sbStatusMessage.Width = 5
        '
        'sbProject2
        '
        Me.sbProject2.Name = "sbProject2"
        Me.sbProject2.Width = 5
        '
        'sbProject1
        '
        Me.sbProject1.Name = "sbProject1"
        Me.sbProject1.Text = "none"
        Me.sbProject1.Width = 110
        '
        'mnuView0
        '
        Me.mnuView0.Index = -1
        Me.mnuView0.Text = "zoomin"
        '
        'mnuView1
        '
        Me.mnuView1.Index = -1
        Me.mnuView1.Text = "zoomout"
        '
        'mnuViewstylestrategy
        '
        Me.mnuViewstylestrategy.Enabled = False
        Me.mnuViewstylestrategy.Index = -1
        Me.mnuViewstylestrategy.Text = "style strategy"
        '
        'mnuView2
        '
        Me.mnuView2.Index = -1
        Me.mnuView2.Text = "privacy"
        '
        'mnuViewObjectivesByStrategy
        '
        Me.mnuViewObjectivesByStrategy.Index = -1
        Me.mnuViewObjectivesByStrategy.Text = "Objective Priorities"
        '
        'mnuMapsObjectivesByActivity
        '
        Me.mnuMapsObjectivesByActivity.Index = -1
        Me.mnuMapsObjectivesByActivity.Text = "Objectives by Activity"
        '
        'mnuViewTActs
        '
        Me.mnuViewTActs.Index = -1
        Me.mnuViewTActs.Text = "Task Activities"
        '
        'mnuViewAssignmentsByTActivity
        '
        Me.mnuViewAssignmentsByTActivity.Index = -1
        Me.mnuViewAssignmentsByTActivity.Text = "Staffing Assignments"
        '
        'mnuWindowScreen1152
        '
        Me.mnuWindowScreen1152.Index = -1
        Me.mnuWindowScreen1152.Text = "1152 x 864"
        '
        'mnuWindowSep16
        '
        Me.mnuWindowSep16.Index = -1
        Me.mnuWindowSep16.Text = "-"
        '
        'mnuViewCommands
        '
        Me.mnuViewCommands.Index = -1
        Me.mnuViewCommands.Text = "Activity Commands"
        '
        'mnuViewCustom
        '
        Me.mnuViewCustom.Index = -1
        Me.mnuViewCustom.Text = "NoText"
        '
        'mnuViewResize
        '
        Me.mnuViewResize.Index = -1
        Me.mnuViewResize.Text = "-"
        '
        'rbViewMostRecent
        '
        Me.rbViewMostRecent.Name = "rbViewMostRecent"
        '
        'mnuViewSep48
        '
        Me.mnuViewSep48.Index = -1
        Me.mnuViewSep48.Text = "-"
        '
        'mnuView4
        '
        Me.mnuView4.Index = -1
        Me.mnuView4.Text = "-"
        '
        'mnuView5
        '
        Me.mnuView5.Index = -1
        Me.mnuView5.Text = "-"
        '
        'mnuViewPanCenter
        '
        Me.mnuViewPanCenter.Index = -1
        Me.mnuViewPanCenter.Text = "Center View at Selected Date"
        '
        'mnuViewPanEnd
        '
        Me.mnuViewPanEnd.Index = -1
        Me.mnuViewPanEnd.Text = "Center View at End Date"
        '
        'mnuWindowSep15
        '
        Me.mnuWindowSep15.Index = -1
        Me.mnuWindowSep15.Text = "-"
        '
        'mnuWindowsGraph
        '
        Me.mnuWindowsGraph.Index = -1
        Me.mnuWindowsGraph.Text = "Graph Title"
        '
        'mnuWindowSep14
        '
        Me.mnuWindowSep14.Index = -1
        Me.mnuWindowSep14.Text = "-"
        '
        'mnuToolsReconcileActivityAudits
        '
        Me.mnuToolsReconcileActivityAudits.Index = -1
        Me.mnuToolsReconcileActivityAudits.Text = "Reconcile Activity Audits"
        '
        'mnuFileSbDivider
        '
        Me.mnuFileSbDivider.Index = -1
        Me.mnuFileSbDivider.Text = "sbdivider2"
        '
        'mnuFileSbSep2
        '
        Me.mnuFileSbSep2.Index = -1
        Me.mnuFileSbSep2.Text = "sbsep2"
        '
        'mnuFileSbSep1
        '
        Me.mnuFileSbSep1.Index = -1
        Me.mnuFileSbSep1.Text = "sbsep1"
        '
        'mnuFileSbDivider2
        '
        Me.mnuFileSbDivider2.Index = -1
        Me.mnuFileSbDivider2.Text = "sbdivider2"
        '
        'mnuFileSb1Divider
        '
        Me.mnuFileSb1Divider.Index = -1
        Me.mnuFileSb1Divider.Text = "-"
        '
        'mnuFileSb2Divider
        '
        Me.mnuFileSb2Divider.Index = -1
        Me.mnuFileSb2Divider.Text = "-"
        '
        'mnuStrategy
        '
        Me.mnuStrategy.Index = -1
        Me.mnuStrategy.Text = "&Miscellaneous"
        '
        'mnuStrategyActions
        '
        Me.mnuStrategyActions.Index = -1
        Me.mnuStrategyActions.Text = "(En)able Activities/Deliverables"
        '
        'mnuMode
        '
        Me.mnuMode.Index = -1
        Me.mnuMode.Text = "&Mode"
        '
        'mnuDebug
        '
        Me.mnuDebug.Index = -1
        Me.mnuDebug.Text = "De&bug"
        '
        'mnuPatternEngine
        '
        Me.mnuPatternEngine.Enabled = False
        Me.mnuPatternEngine.Index = -1
        Me.mnuPatternEngine.Text = "Pattern Engine"
        '
        'mnuTaskMorph
        '
        Me.mnuTaskMorph.Enabled = False
        Me.mnuTaskMorph.Index = -1
        Me.mnuTaskMorph.Text = "Resize Project"
        '
        'mnuTaskForecast
        '
        Me.mnuTaskForecast.Enabled = False
        Me.mnuTaskForecast.Index = -1
        Me.mnuTaskForecast.Text = "Fore&cast"
        '
        'tmrStats
        '
        Me.tmrStats.Interval = 500
        '
        'mnuFile
        '
        Me.mnuFile.Index = -1
        Me.mnuFile.Name = ""
        Me.mnuFile.Text = "&File"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = -1
        Me.mnuFileExit.Text = "&Exit"
        '
        'mnuWindowScreen
        '
        Me.mnuWindowScreen.Index = -1
        Me.mnuWindowScreen.Text = "Screen Resolutions"
        '
        'OtherIcons22
        '
        Me.OtherIcons22.ImageStream = CType(resources.GetObject("OtherIcons22.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.OtherIcons22.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolIcons
        '
        Me.ToolIcons.ImageStream = CType(resources.GetObject("ToolIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuHelpProductInfo
        '
        Me.mnuHelpProductInfo.Index = -1
        Me.mnuHelpProductInfo.Text = "Product &Information"
        '
        'tmrGame
        '
        Me.tmrGame.Enabled = True
        Me.tmrGame.Interval = 5
        '
        'tmrSimulationMode
        '
        Me.tmrSimulationMode.Interval = 1000
        '
        'mnuDebugDebuggingLevel
        '
        Me.mnuDebugDebuggingLevel.Index = -1
        Me.mnuDebugDebuggingLevel.Text = "&Set Debugging Level..."
        '
        'mnuDebugQuickFixDBInfo
        '
        Me.mnuDebugQuickFixDBInfo.Index = -1
        Me.mnuDebugQuickFixDBInfo.Text = "Quick Fix Current DB Info File"
        '
        'mnuDebugFixDBInfo
        '
        Me.mnuDebugFixDBInfo.Index = -1
        Me.mnuDebugFixDBInfo.Text = "Fix Current DB Info File"
        '
        'mnuDebugSep1
        '
        Me.mnuDebugSep1.Index = -1
        Me.mnuDebugSep1.Text = "-"
        '
        'mnuDebugCheckIntegrity
        '
        Me.mnuDebugCheckIntegrity.Index = -1
        Me.mnuDebugCheckIntegrity.Text = "Check Integrity"
        '
        'mnuDebugMergeUsers
        '
        Me.mnuDebugMergeUsers.Enabled = False
        Me.mnuDebugMergeUsers.Index = -1
        Me.mnuDebugMergeUsers.Text = "Merge User Databases"
        '
        'mnuDebugExecuteCommand
        '
        Me.mnuDebugExecuteCommand.Index = -1
        Me.mnuDebugExecuteCommand.Text = "Execute Command"
        '
        'mnuDebugShowVariable
        '
        Me.mnuDebugShowVariable.Index = -1
        Me.mnuDebugShowVariable.Text = "Show System Variables"
        '
        'mnuTest
        '
        Me.mnuTest.Index = -1
        Me.mnuTest.Text = "Te&st"
        '
        'mnuTestGetKey
        '
        Me.mnuTestGetKey.Index = -1
        Me.mnuTestGetKey.Text = "Get CodeKey"
        '
        'mnuTestSetKey
        '
        Me.mnuTestSetKey.Index = -1
        Me.mnuTestSetKey.Text = "Set CodeKey"
        '
        'mnuTestBulkRowCommit
        '
        Me.mnuTestBulkRowCommit.Index = -1
        Me.mnuTestBulkRowCommit.Text = "Execute bulk rowcommit..."
        '
        'mnuTestTimeline
        '
        Me.mnuTestTimeline.Index = -1
        Me.mnuTestTimeline.Text = "General VB Test"
        '
        'mnuTestShowVariables
        '
        Me.mnuTestShowVariables.Index = -1
        Me.mnuTestShowVariables.Text = "Show Variables"
        '
        'mnuTestShowOTDB
        '
        Me.mnuTestShowOTDB.Index = -1
        Me.mnuTestShowOTDB.Text = "Show OTDB"
        '
        'mnuDebugSpy
        '
        Me.mnuDebugSpy.Index = -1
        Me.mnuDebugSpy.Text = "Data Spy"
        '
        'mnuDebugSimulate2
        '
        Me.mnuDebugSimulate2.Enabled = False
        Me.mnuDebugSimulate2.Index = -1
        Me.mnuDebugSimulate2.Text = "-"
        '
        'mnuDebugSimulate
        '
        Me.mnuDebugSimulate.Index = -1
        Me.mnuDebugSimulate.Text = "Simulate Strategy"
        '
        'mnuDebugEndSim
        '
        Me.mnuDebugEndSim.Index = -1
        Me.mnuDebugEndSim.Text = "End &Simulation"
        '
        'mnuDebugDisplayCommands
        '
        Me.mnuDebugDisplayCommands.Index = -1
        Me.mnuDebugDisplayCommands.Text = "Strategy Options"
        '
        'mnuDebugMaxROIM
        '
        Me.mnuDebugMaxROIM.Index = -1
        Me.mnuDebugMaxROIM.Text = "View Strategies"
        '
        'mnuDebugShowPatternStepState
        '
        Me.mnuDebugShowPatternStepState.Index = -1
        Me.mnuDebugShowPatternStepState.Text = "Show Pattern Step State"
        '
        'mnuDebugProcessSymbol
        '
        Me.mnuDebugProcessSymbol.Index = -1
        Me.mnuDebugProcessSymbol.Text = "Process Symbol"
        '
        'mnuDebugSim
        '
        Me.mnuDebugSim.Index = -1
        Me.mnuDebugSim.Text = "Simulation"
        '
        'mnuDebugExportSimulation
        '
        Me.mnuDebugExportSimulation.Index = -1
        Me.mnuDebugExportSimulation.Text = "Export To Simulator.mdb"
        '
        'tmrProcessSymbol
        '
        Me.tmrProcessSymbol.Interval = 1
        '
        'tmrAnimation
        '
        Me.tmrAnimation.Interval = 10
        '
        'tmrProcessCmds
        '
        Me.tmrProcessCmds.Interval = 1
        '
        'tmrPeriodicTasks
        '
        Me.tmrPeriodicTasks.Interval = 300000
        '
        'rtbLog
        '
        Me.rtbLog.Location = New System.Drawing.Point(272, 631)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.Size = New System.Drawing.Size(648, 43)
        Me.rtbLog.TabIndex = 17
        Me.rtbLog.Text = ""
        Me.rtbLog.Visible = False
        '
        'picSplash
        '
        Me.picSplash.BackColor = System.Drawing.SystemColors.Window
        Me.picSplash.Location = New System.Drawing.Point(0, 0)
        Me.picSplash.Name = "picSplash"
        Me.picSplash.Size = New System.Drawing.Size(808, 632)
        Me.picSplash.TabIndex = 19
        Me.picSplash.TabStop = False
        '
        'Loading
        '
        Me.Loading.ImageSize = New System.Drawing.Size(21, 21)
        Me.Loading.TransparentColor = System.Drawing.Color.Transparent
        '
        'imlKeywordIcons
        '
        Me.imlKeywordIcons.ImageSize = New System.Drawing.Size(11, 11)
        Me.imlKeywordIcons.TransparentColor = System.Drawing.Color.Magenta
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(19, 19)
        Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        '
        'mnuStrategyFinder
        '
        Me.mnuStrategyFinder.Enabled = False
        Me.mnuStrategyFinder.Index = -1
        Me.mnuStrategyFinder.Text = "Strategy Finder"
        '
        'mnuStrategyRiskPromptness
        '
        Me.mnuStrategyRiskPromptness.Index = -1
        Me.mnuStrategyRiskPromptness.Text = "Strategy Lateness"
        '
        'LocalFiles
        '
        Me.LocalFiles.ImageStream = CType(resources.GetObject("LocalFiles.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LocalFiles.TransparentColor = System.Drawing.Color.Transparent
        '
        'tmrTestVisibleDelay
        '
        Me.tmrTestVisibleDelay.Interval = 10000
        '
        'mdiMain
        '
        Me.ClientSize = New System.Drawing.Size(1018, 578)
        Me.Controls.Add(Me.rtbLog)
        Me.Controls.Add(Me.picSplash)
        Me.IsMdiContainer = True
        Me.Name = "mdiMain"
        Me.Text = "OnTrack 4.0"
        CType(Me.sbMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbTimeLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbTimeEnd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbTimeStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbyrwk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbKpiStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbKpiClassificationLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbKpiClassificationCenter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbKpiClassificationRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbGeneralInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbStatusMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbProject2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbProject1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSplash, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Public WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents mnuDebugSim As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWindowScreen As System.Windows.Forms.MenuItem
    Friend WithEvents OtherIcons22 As System.Windows.Forms.ImageList
    Friend WithEvents ToolIcons As System.Windows.Forms.ImageList

End Class
