Option Strict Off
Option Explicit On

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The program's start: sets up what every part expects to find, then opens the main window.
''' </summary>
Public Module modStart

    ''' <summary>
    ''' The program's settings: table INI of OT.otd in the program's folder.
    ''' </summary>
    Public Const INI_DB As String = "\OT.otd"
    Public Const INI_TABLE As String = "INI"

    ''' <summary>
    ''' The data store, initialized at the start and terminated when the program closes.
    ''' </summary>
    Private moDataStore As OTDataStoreAPI2009.CDataStoreLib

    ''' <summary>
    ''' The user's login to the web service (goWebComm), made in the background at the start: the
    ''' data service's provider and user of the INI, and the date the service gave, for the logout.
    ''' </summary>
    Private msWebProvider, msWebUser As String
    Friend moWebLogin As Threading.Tasks.Task(Of Date)

    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(Startup())
        Shutdown()
    End Sub

    ''' <summary>
    ''' Sets up the globals in the order the parts rely on and returns the main window, ready to show.
    ''' </summary>
    Public Function Startup() As OTCore2009.mdiMain
        Dim oMain As OTCore2009.mdiMain

        ObroVia.modOTError.InitError(AppPath(), AppName() & ".log")

        goGlobals.goIni = New CIni(AppPath() & INI_DB, INI_TABLE)
        If goGlobals.gcolProfiles Is Nothing Then goGlobals.gcolProfiles = New SortedList
        goGlobals.InternetTimeOut = goGlobals.goIni.LoadData("Options", "InternetTimeOut", 30)
        goGlobals.LimitBarsDaily = goGlobals.goIni.LoadData("Options", "LimitBarsDaily", 0)
        goGlobals.OnDemand = goGlobals.goIni.LoadData("Data", "OnDemand", False)

        If goTradePeriodMgr Is Nothing Then goTradePeriodMgr = New CTradePeriodMgr

        OTCore2009.modMain.goSecurity = New CSecurity
        OTTradePlanEngine2009.modTradePlanEngine.goSecurity = OTCore2009.modMain.goSecurity

        goOTProcessCallback = New CProcessCallback(OTCore2009.modMain.goSecurity)
        goDataServer = goOTProcessCallback

        OTVotingEngine2009.modMain.goVote = New OTVotingEngine2009.CStrategyManager
        ObroVel.modMain.goDPMgr = New OTProcess2009.CDPMgr
        goOTProcessCallback.DPMgr = ObroVel.modMain.goDPMgr
        ObroVel.modMain.goIndiLib = New OTIndi2009.CIndicatorLib
        OTLanguage2009._modIndicators._Initialize(ObroVel.modMain.goIndiLib)
        ObroVia.modMain.goProcess = New OTProcess2009.CProcessLib
        OTProcess2009.modMain.goSeasonality = New OTProcess2009.CSeasonality
        OTProcess2009.modMain.goSeasonality.Initialize()
        OTProcess2009.modMain.goCOTData = New OTProcess2009.CCOTData
        OTProcess2009.modMain.goCOTData.Initialize("")

        moDataStore = New OTDataStoreAPI2009.CDataStoreLib
        moDataStore.Initialize()

        Dim oBrokerManager As New OTBrokerageEngine2009.CBrokerManager
        goBrokerManager = oBrokerManager
        oBrokerManager.Initialize(New CCtrlSignalWatch, ObroVel.modMain.goDPMgr, Nothing, Nothing, New COrderEventsNotify, Nothing, Nothing, Nothing, OTCore2009.modMain.goSecurity.CustomerNumber)

        ' A web service that doesn't answer must not hold up the start: the login runs in the background.
        Dim oWebComm As New OTWeb2009.CWebComm
        OTCore2009.modMain.goWebComm = oWebComm
        msWebProvider = goGlobals.goIni.LoadData("Data", "DownloadProgID", OTProcess2009.CDPMgr.DOWNLOAD_PROGID)
        msWebUser = goGlobals.goIni.LoadData("Data", "User", "")
        moWebLogin = Threading.Tasks.Task.Run(Function() oWebComm.LoginUser(msWebProvider, msWebUser, "", AppName(), goGlobals.DISPLAY_VER, "", Environment.OSVersion.VersionString, Environment.MachineName, "", "", "", ""))

        oMain = New OTCore2009.mdiMain
        oMain.sbStatusVisible = True
        ObroVia.modMain.goMouse = oMain
        goMainWindow = oMain
        oMain.tmrPeriodicTasksEnabled = True
        Return oMain
    End Function

    ''' <summary>
    ''' What the program closes after its main window: the user's logout, the brokers, the data store
    ''' and the seasonal and COT databases.
    ''' </summary>
    Public Sub Shutdown()
        Dim oWebComm As OTWeb2009.CWebComm = OTCore2009.modMain.goWebComm
        If oWebComm IsNot Nothing AndAlso moWebLogin.Result > Date.MinValue Then oWebComm.LogoutUser(msWebProvider, msWebUser, moWebLogin.Result, OTProcess2009.modMain.goSymbolMgr.Count, New Short() {}, New Short() {}, New Short() {})
        If oWebComm IsNot Nothing Then oWebComm.Dispose()
        OTCore2009.modMain.goWebComm = Nothing
        If goBrokerManager IsNot Nothing Then goBrokerManager.Shutdown()
        goBrokerManager = Nothing
        If moDataStore IsNot Nothing Then moDataStore.Terminate()
        moDataStore = Nothing
        If OTProcess2009.modMain.goSeasonality IsNot Nothing Then OTProcess2009.modMain.goSeasonality.Terminate()
        OTProcess2009.modMain.goSeasonality = Nothing
        If OTProcess2009.modMain.goCOTData IsNot Nothing Then OTProcess2009.modMain.goCOTData.Terminate()
        OTProcess2009.modMain.goCOTData = Nothing
    End Sub

End Module
