Option Strict Off
Option Explicit On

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

        moDataStore = New OTDataStoreAPI2009.CDataStoreLib
        moDataStore.Initialize()

        Dim oBrokerManager As New OTBrokerageEngine2009.CBrokerManager
        goBrokerManager = oBrokerManager
        oBrokerManager.Initialize(New CCtrlSignalWatch, ObroVel.modMain.goDPMgr, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, OTCore2009.modMain.goSecurity.CustomerNumber)

        oMain = New OTCore2009.mdiMain
        oMain.sbStatusVisible = True
        ObroVia.modMain.goMouse = oMain
        Return oMain
    End Function

    ''' <summary>
    ''' What the program closes after its main window: the brokers and the data store.
    ''' </summary>
    Public Sub Shutdown()
        If goBrokerManager IsNot Nothing Then goBrokerManager.Shutdown()
        goBrokerManager = Nothing
        If moDataStore IsNot Nothing Then moDataStore.Terminate()
        moDataStore = Nothing
    End Sub

End Module
