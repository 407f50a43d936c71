' Declares the COM-visible contract for the object that owns profile-wide settings and services.
' It reports the profile's mode and minimum timeframe, lists the analyzed periodicity and
' compression pairs, and looks up symbols and real-time data groups. It also manages indicator
' columns in the configuration database and loads and saves group trader settings. Most lookups
' return a Boolean status and pass their results back through ByRef arguments instead of a return
' value.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("179843DB-55B9-44B5-8065-2747D21E93EF")> _
Public Interface IWorld
	
	Property Name() As String
	ReadOnly Property MinPeriodicity() As enuPeriodicity
	ReadOnly Property MinCompression() As Short
	''' <summary>
	''' Fills the caller's TypeAnalyzeSettings in place and reports through the Boolean whether
	''' settings were produced.
	''' </summary>
	Function GetAnalyzeSettings(ByVal oTP As INSTradePeriodPC, ByVal nMinPeriodicity As enuPeriodicity, ByVal nMinCompression As Short, ByRef tSettings As TypeAnalyzeSettings) As Boolean
	Function GetRTDataGroup(ByVal sGroup As String) As IOTRTData
	Function GroupExists(ByVal sGroup As String) As Boolean
	ReadOnly Property ProfileMode() As enuProfileMode
	ReadOnly Property IsEODProfile() As Boolean
	ReadOnly Property IsRTProfile() As Boolean
	ReadOnly Property IsTestProfile() As Boolean
    Function PCAnalyzed(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
    ''' <summary>
    ''' PCByIndex is meant to be called for indexes within this count, and it returns each pair and
    ''' its two analysis flags through ByRef arguments.
    ''' </summary>
    ReadOnly Property NumPCS() As Integer
    Sub PCByIndex(ByVal nIndex As Integer, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short, ByRef bAnalyzeStrategies As Boolean, ByRef bAnalyzePatterns As Boolean)
    Sub Transform()
    Sub UpdateWorld(ByVal bForced As Boolean)
	''' <summary>
	''' Takes the symbol and returns its base symbol, name, country, exchange, group and type
	''' through ByRef arguments. The Boolean result tells whether those outputs hold a found symbol.
	''' </summary>
	Function FindSymbolEx(ByVal sSymbol As String, ByRef sBaseSymbol As String, ByRef sName As String, ByRef sCountry As String, ByRef sExchange As String, ByRef sGroup As String, ByRef nSymbolType As enuSymbolType) As Boolean
    Sub ClickVote(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal nRec As Integer, ByVal oDP As IOTDP, ByVal oAnalyze As IAnalyze, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Sub ResetDataLoadStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Function AddIndicatorColumnToConfigDatabase(ByVal sDatabaseField As String, ByVal sColumnName As String, ByVal sDescription As String, ByVal nPosition As Integer, ByVal sSettings As String, ByVal bProfile As Boolean, ByVal bGlobal As Boolean) As Boolean
    Function RemoveColumnFromConfigDatabase(ByVal sColumnName As String, ByVal bProfile As Boolean, ByVal bGlobal As Boolean) As Boolean
    ''' <summary>
    ''' Fills two parallel string arrays, fields and settings, and returns a count of columns.
    ''' </summary>
    Function GetIndicatorColumns(ByRef asFields() As String, ByRef asSettings() As String) As Integer
    ''' <summary>
    ''' The load and save calls both take the structure ByRef, so a load overwrites the caller's
    ''' copy.
    ''' </summary>
    Sub LoadGroupTraderSettings(ByRef tSettings As TypeGroupTraderSettings)
    Sub SaveGroupTraderSettings(ByRef tSettings As TypeGroupTraderSettings)
End Interface
