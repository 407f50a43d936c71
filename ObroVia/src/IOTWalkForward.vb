' Drives the application from outside. It can report and close the application, open, reopen and
' close profiles, switch between real and lab modes, fetch data providers and the provider
' manager, read focus-list fields, run to-do jobs, step bars and dump trades to a file. Several
' calls return state through ByRef or a return value rather than raising events.
Option Strict Off
Option Explicit On

Imports stdole
Imports DAO
Imports System.Runtime.InteropServices
<Guid("52965981-1F30-4E54-96C4-8A01C37B4442")> Public Interface IOTWalkForward

    ''' <summary>
    ''' Both flags come back ByRef, so one call reports whether the application is initialized and
    ''' whether it already existed.
    ''' </summary>
    Sub OTStatus(ByRef bInitialized As Boolean, ByRef bExisting As Boolean)

    Sub CloseOT(ByVal nMethod As enumShutdownMethod)

    ReadOnly Property ProfileName() As String

    Function OTPath() As String

    Sub ProcessCommands()

    Sub ChangeMode(ByVal nMode As enuMode)

    Sub CloseProfile()

    Function OpenProfile(ByVal sProfileName As String) As Boolean

    Sub CloseOpenProfileWindow()

    Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTDP

    ''' <summary>
    ''' Same symbol identity as GetDP plus periodicity and compression, to get a provider for a
    ''' specific bar size.
    ''' </summary>
    Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP

    Sub CloseAllCharts()

    ''' <summary>
    ''' There are thirteen Boolean parameters in a row, so positional calls are easy to misorder.
    ''' Named arguments keep each switch visible, as in RunToDo(bAnalyze:=True, ...).
    ''' </summary>
    Sub RunToDo(ByVal bUpdateCOT As Boolean, ByVal bUpdatePortfolio As Boolean, ByVal bConfirmOrders As Boolean, ByVal bDownloadData As Boolean, ByVal bRunLists As Boolean, ByVal bRecalcAllOmniScanLists As Boolean, ByVal bAnalyze As Boolean, ByVal bForceALL As Boolean, ByVal bAnalyzeCurrentListOnly As Boolean, ByVal bTrain As Boolean, ByVal bIncludeGroupComponents As Boolean, ByVal bRunPortfolioSimulation As Boolean, ByVal bWaitForCompletion As Boolean)

    Sub RunToDoDefault(ByVal bWaitForCompletion As Boolean)

    ReadOnly Property ProfileDBPath() As String

    ReadOnly Property FloatingBackTestPeriod() As Boolean

    ReadOnly Property LimitDataToFTBTPeriod() As Boolean

    Sub FreeDataReference()

    Sub ReOpenProfile()

    Function GetDPMgr() As IOTDPMgr

    Function GetFLField(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sStrategy As String, ByVal sField As String, ByVal bSymbols32 As Boolean) As Object

    Sub ReloadAllData()

    Sub SetModeReal()

    ''' <summary>
    ''' Lab mode takes a starting market date and balance. AdvanceBar returns a Date, so a caller
    ''' can see the date after each step.
    ''' </summary>
    Sub SetModeLab(ByVal dMarketdate As Date, ByVal dStartBal As Double)

    Function AdvanceBar() As Date

    Sub DumpTrades(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal sFile As String)

End Interface
