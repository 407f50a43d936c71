Option Strict On
Option Explicit On

Imports ObroVia.modOTError

Public Module modMain
    Friend Const PROJECT_NAME As String = "Process Library"
    Friend Const PROJECT_NAME_SHORT As String = "Process"
    Friend Const PROJECT_NAMESPACE As String = "OTProcess2009"

    Public Const NATIVEDATASOURCE As String = "Nirvana" 'Only use of this symbol is in DailyUpdates (SetDataSource). Do not use anymore.
    Public Const COMPRESSION_LOADDATA As Short = 1 'Only use is in CSymbol.LoadData. Do not use! use DS_COMP_SPLITSTART/SPLITMIDDLE/SPLITEND.

    Public Const ALLSTRATEGIES As String = "All Strategies"

    Public Const PAT_STATS_TABLE As String = "PatternStats"


    Public Const INI_SECT_TASK_LIST As String = "To Do List"
    Public Const INI_ITEM_DATE_LAST_TESTSYSTEMS As String = "LastTestSystems Date" 'This is used in frmDailyUpdate as well.

    'Constants moved from modGlobals
    Friend Const COTDATABASE As String = "\Database\cot32.otd"
    Friend Const SEASONALITYDATABASE As String = "\Database\season32.otd"

    'NOTE: If a new object is created to the main engine in the Analysis Server, it needs to
    'be customized for RTSimulation. This could simply mean that it is told it is in RT Simulation
    'mode, or it could (such as for the AnalyzeServer copy) mean a different instance is created
    'because of changes made in RTSimulation. This is because LoadData could be called to the
    'DataServer in RTSimulation mode and the main engine does not know about it. By telling it
    'it is in RT mode, it knows to go back to the AnalyzeServer copy instead of loading the DataSymbol
    'that might have new data on it.

    Public goAnalyzeServer As CAnalyzeServer
    Public goOmniScans As ObroVel.COmniScans
    Public goDataSymbolObject As New CSymbol
    Public goCOTData As CCOTData
    Public goSeasonality As CSeasonality
    Public goGraphicalObjects As CGraphicalObjects
    ''' <summary>
    ''' The open profile's world (the start sets it). The work in hand is ObroVia's goProcess.
    ''' </summary>
    Public goWorld As IWorld

    'NOTE: READ THIS!!
    'See comments in DataServer class.
    Friend goSecurity As New CSecurity


    'Dates
    Public Const DATE_INVALID As Date = #12:00:00 AM# 'This is invalid date value if real data is being dealed with
    ''' <summary>
    ''' One day after RootDate.
    ''' </summary>
    Public Const DATE_EARLIEST As Date = #1/2/1970# 'Used for when bar count is negative: used to standardize start date if past year chosen. 
    Public Const RootDate As Date = #1/1/1970# 'used only by RTMgr. Change dim command as well (D 21)
    Public Const DEF_DATE As Date = #1/1/1998# 'used by default only by CPatternRowCriteria and CPropertyRowCriteria.

    ''' <summary>
    ''' Created with the module and shared by every caller in the process. All symbols registered
    ''' anywhere land in this one list.
    ''' </summary>
    Public goSymbolMgr As New CSymbolMgr()

    Friend gbTraceData As Boolean = False
    ''' <summary>
    ''' Its level is read from a "DebugRealTime" switch in the application config. With no entry it
    ''' stays off.
    ''' </summary>
    Friend gtsDebugRealTime As New TraceSwitch("DebugRealTime", "RealTime Tracing")
End Module
