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

    Public Sub Main()
        Application.EnableVisualStyles()
        Application.Run(Startup())
    End Sub

    ''' <summary>
    ''' Sets up the globals in the order the parts rely on and returns the main window, ready to show.
    ''' </summary>
    Public Function Startup() As OTCore2009.mdiMain
        Dim oMain As OTCore2009.mdiMain

        ObroVia.modOTError.InitError(AppPath(), AppName() & ".log")

        goGlobals.goIni = New CIni(AppPath() & INI_DB, INI_TABLE)
        If goGlobals.gcolProfiles Is Nothing Then goGlobals.gcolProfiles = New SortedList

        If goTradePeriodMgr Is Nothing Then goTradePeriodMgr = New CTradePeriodMgr

        OTCore2009.modMain.goSecurity = New CSecurity

        goOTProcessCallback = New CProcessCallback(OTCore2009.modMain.goSecurity)
        goDataServer = goOTProcessCallback

        oMain = New OTCore2009.mdiMain
        oMain.sbStatusVisible = True
        ObroVia.modMain.goMouse = oMain
        Return oMain
    End Function

End Module
