Imports ObroVia
Imports BradaTia

''' <summary>
''' The program as a test run drives it (OT2009.CCtrlWalkforward, IOTWalkForward): its profile, its
''' mode and its price series, answered from the program's own objects (goProfile, goGlobals, the
''' data manager ObroVel.modMain.goDPMgr and the open windows). What the program can't do from here is refused.
''' </summary>
Public Class CCtrlWalkforward
    Implements IOTWalkForward

    ''' <summary>
    ''' bExisting is always True because this object lives inside the running program. "Initialized"
    ''' means only that a profile is open.
    ''' </summary>
    Public Sub OTStatus(ByRef bInitialized As Boolean, ByRef bExisting As Boolean) Implements IOTWalkForward.OTStatus
        bExisting = True
        bInitialized = goProfile IsNot Nothing
    End Sub

    Public Sub CloseOT(ByVal nMethod As enumShutdownMethod) Implements IOTWalkForward.CloseOT
        ' nMethod is ignored. Application.Exit closes the forms and ends the message loop, so
        ' Application.Run in Main returns and Shutdown runs afterwards.
        Application.Exit()
    End Sub

    Public ReadOnly Property ProfileName() As String Implements IOTWalkForward.ProfileName
        Get
            Return If(goProfile Is Nothing, "", goProfile.Name)
        End Get
    End Property

    Public Function OTPath() As String Implements IOTWalkForward.OTPath
        Return AppPath()
    End Function

    Public Sub ProcessCommands() Implements IOTWalkForward.ProcessCommands
        ' Pumps the pending window messages on the calling thread. Handlers, including ones that
        ' call back into this object, can run before this returns.
        Application.DoEvents()
    End Sub

    Public Sub ChangeMode(ByVal nMode As enuMode) Implements IOTWalkForward.ChangeMode
        ' The mode is stored in goGlobals, which CCtrlSignalWatch.Mode reads back.
        goGlobals.Mode = nMode
    End Sub

    Public Sub CloseProfile() Implements IOTWalkForward.CloseProfile
        ' Only the reference is dropped. ProfileName then returns "", OTStatus reports not
        ' initialized, and FloatingBackTestPeriod can no longer be read.
        goProfile = Nothing
    End Sub

    ''' <summary>
    ''' Opens the profile of that name; False when it doesn't exist.
    ''' </summary>
    Public Function OpenProfile(ByVal sProfileName As String) As Boolean Implements IOTWalkForward.OpenProfile
        ' The CProfile is built only to learn its database path. goProfile is untouched until the
        ' file has been found.
        Dim oProfile As New CProfile With {.Name = sProfileName}
        ' Backslashes in the path are turned into the platform's separator before the check. On
        ' Windows the separator is already a backslash, so nothing changes there.
        If Not IO.File.Exists(oProfile.ProfileDatabase.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Return False
        goProfile = oProfile
        Return True
    End Function

    Public Sub CloseOpenProfileWindow() Implements IOTWalkForward.CloseOpenProfileWindow
        ' ToList takes a snapshot first, because closing a form removes it from OpenForms while
        ' the loop would still be enumerating that collection.
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.Name = "frmProfileOpen").ToList()
            oForm.Close()
        Next
    End Sub

    Public Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTDP Implements IOTWalkForward.GetDP
        ' Uses the main time frame from goGlobals, the same pair CCtrlSignalWatch reports.
        Return GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, goGlobals.MainPeriodicity, goGlobals.MainCompression)
    End Function

    ''' <summary>
    ''' The symbol's price series in that time frame from the data manager; Nothing when it has none.
    ''' </summary>
    Public Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTWalkForward.GetDPEx
        Dim tSymbol As New tSymbol
        ' Before Startup creates the data manager, there is no series to return.
        If ObroVel.modMain.goDPMgr Is Nothing Then Return Nothing
        Return ObroVel.modMain.goDPMgr.GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, tSymbol, nPeriodicity, nCompression, False)
    End Function

    Public Sub CloseAllCharts() Implements IOTWalkForward.CloseAllCharts
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(o) o.IsMdiChild).ToList()
            oForm.Close()
        Next
    End Sub

    Public Sub RunToDo(ByVal bUpdateCOT As Boolean, ByVal bUpdatePortfolio As Boolean, ByVal bConfirmOrders As Boolean, ByVal bDownloadData As Boolean, ByVal bRunLists As Boolean, ByVal bRecalcAllOmniScanLists As Boolean, ByVal bAnalyze As Boolean, ByVal bForceALL As Boolean, ByVal bAnalyzeCurrentListOnly As Boolean, ByVal bTrain As Boolean, ByVal bIncludeGroupComponents As Boolean, ByVal bRunPortfolioSimulation As Boolean, ByVal bWaitForCompletion As Boolean) Implements IOTWalkForward.RunToDo
        ' Only the download step is supported. A call with bDownloadData False throws, whatever
        ' the other flags are. When it is True, the other flags, including bWaitForCompletion, are
        ' ignored and the loop runs to the end before returning.
        If Not bDownloadData Then Throw New NotSupportedException(TL("The to-do list can't be run from here."))
        ' The data download: the bars the profile's symbols lack, through the data manager's download plug-in.
        For Each sSymbol As String In OTCore2009.mdiMain.ProfileSymbols()
            ' DirectCast requires the data manager to be the CDPMgr that Startup creates. Any
            ' other object throws InvalidCastException, and a manager of Nothing fails on the
            ' call. The symbols are downloaded one at a time in the order ProfileSymbols returns
            ' them.
            DirectCast(ObroVel.modMain.goDPMgr, OTProcess2009.CDPMgr).DownloadData(sSymbol)
        Next
    End Sub

    Public Sub RunToDoDefault(ByVal bWaitForCompletion As Boolean) Implements IOTWalkForward.RunToDoDefault
        Throw New NotSupportedException(TL("The to-do list can't be run from here."))
    End Sub

    Public ReadOnly Property ProfileDBPath() As String Implements IOTWalkForward.ProfileDBPath
        Get
            ' Returns "" when no profile is open, unlike FloatingBackTestPeriod, which needs one.
            Return If(goProfile Is Nothing, "", goProfile.ProfileDatabase)
        End Get
    End Property

    Public ReadOnly Property FloatingBackTestPeriod() As Boolean Implements IOTWalkForward.FloatingBackTestPeriod
        Get
            Dim tSettings As TypeAnalyzeSettings
            ' Callable only with a profile open: goProfile is dereferenced without a check, so
            ' with none open this throws NullReferenceException.
            goProfile.GetAnalyzeSettings(Nothing, -1, 0, tSettings)
            Return tSettings.bFloatingBacktest
        End Get
    End Property

    Public ReadOnly Property LimitDataToFTBTPeriod() As Boolean Implements IOTWalkForward.LimitDataToFTBTPeriod
        Get
            ' Always False: data is never limited to that period here.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Holds no series of its own, so there is nothing to free.
    ''' </summary>
    Public Sub FreeDataReference() Implements IOTWalkForward.FreeDataReference
    End Sub

    Public Sub ReOpenProfile() Implements IOTWalkForward.ReOpenProfile
        ' The result of OpenProfile is discarded. After CloseProfile, ProfileName is "", so this
        ' looks for the database of an empty name. If that file is missing, goProfile stays as it
        ' was.
        OpenProfile(ProfileName)
    End Sub

    Public Function GetDPMgr() As IOTDPMgr Implements IOTWalkForward.GetDPMgr
        ' This is the shared manager that Startup creates; it may be Nothing before Startup.
        Return ObroVel.modMain.goDPMgr
    End Function

    Public Function GetFLField(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sStrategy As String, ByVal sField As String, ByVal bSymbols32 As Boolean) As Object Implements IOTWalkForward.GetFLField
        Throw New NotSupportedException(TL("The focus list isn't kept here."))
    End Function

    Public Sub ReloadAllData() Implements IOTWalkForward.ReloadAllData
        Throw New NotSupportedException(TL("The data can't be reloaded from here."))
    End Sub

    Public Sub SetModeReal() Implements IOTWalkForward.SetModeReal
        ' LabMarketDate is left as it was, so switching back to lab mode without a new date keeps
        ' the old one.
        goGlobals.Mode = enuMode.REAL_MODE
    End Sub

    Public Sub SetModeLab(ByVal dMarketdate As Date, ByVal dStartBal As Double) Implements IOTWalkForward.SetModeLab
        ' dStartBal is not used. Only the lab market date and the mode are stored.
        goGlobals.LabMarketDate = dMarketdate
        goGlobals.Mode = enuMode.LAB_MODE
    End Sub

    Public Function AdvanceBar() As Date Implements IOTWalkForward.AdvanceBar
        ' Like DumpTrades, GetFLField and ReloadAllData, this always throws NotSupportedException
        ' with a translated message, so callers must be ready to catch it.
        Throw New NotSupportedException(TL("The lab can't be advanced from here."))
    End Function

    Public Sub DumpTrades(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal sFile As String) Implements IOTWalkForward.DumpTrades
        Throw New NotSupportedException(TL("Trades can't be dumped from here."))
    End Sub

End Class
