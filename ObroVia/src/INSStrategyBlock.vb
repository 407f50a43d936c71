' Declares the plug-in contract for one strategy block. Settings are loaded, edited, saved and
' deleted by path, and SetTimeFrames hands over periodicity/compression pairs. Analyze runs over a
' record window of an INSDP and passes results out through an INSVotingSignals reference that it
' may replace. Plot, GetCurrentStops, ClickVote and ClickTrack then work against those signals by
' unique id. The Has* properties and AcceptsMultipleConnections describe how the block connects to
' its child signals.
Imports System.Drawing
Imports dao
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

<Guid("3B04834A-7E7A-49B6-95F5-5F10E2B03BDB")>
Public Interface INSStrategyBlock

#Region "Strategy Definition"
    Function Name() As String
    ''' <summary>
    ''' UniqueID is read/write here, whereas INSVotingSignals exposes its UniqueId as read-only.
    ''' </summary>
    Property UniqueID() As String
    ReadOnly Property Symbol() As String
    ReadOnly Property Timeframe() As Integer
    ReadOnly Property Dirty() As Boolean  'Settings changed ?
    Function Description() As String
    Function LongDescription() As String
    ReadOnly Property HasVote() As Boolean
    ReadOnly Property HasTracks() As Boolean
    ReadOnly Property HasFilters() As Boolean
    'This property is multipleconnecctions = false
    'If it is false only one Child Signal can be connected to the Parent Strategy
    'This logic is used for filters
    'A logical XOR is performed on filters child signals
    'The resulting vote is passed as filter for the parent strategy
    ReadOnly Property AcceptsMultipleConnections() As Boolean
    ReadOnly Property Trainable() As enuAITrain
    'Returns the Date registered in the settings
    ReadOnly Property SettingsDate() As Date

    ''' <summary>
    ''' Overload resolution picks either this four-string form or the form below that adds a DAO
    ''' Database and an OleDbConnection. The dao and OleDb imports are needed only by that second
    ''' form.
    ''' </summary>
    Sub LoadSettings(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal sStrategyPassWord As String)
    'sPath Determines where to save the settings           
    Sub SaveSettings(ByVal sPath As String, ByVal bReSave As Boolean)
    Function EditSettings(ByVal sProfileName As String, ByVal sPath As String) As Boolean
    Sub DeleteSettings(ByVal sPath As String)

    ''' <summary>
    ''' nNumPCs is a Short count passed with two ByRef arrays, one of periodicities and one of
    ''' compressions, which the implementation may resize or replace.
    ''' </summary>
    Sub SetTimeFrames(ByVal nNumPCs As Short, ByRef anPeriodicity() As enuPeriodicity, ByRef anCompression() As Short)
    ''' <summary>
    ''' oVotedSignals is an object reference passed ByRef, so Analyze can hand back a different
    ''' INSVotingSignals instance. tSettings is also ByRef, which lets the call update the caller's
    ''' settings structure.
    ''' </summary>
    Sub Analyze(ByVal oDP As INSDP, _
                ByVal nPeriodicity As enuPeriodicity, _
                ByVal nCompression As Short, _
                ByVal lStartRec As Integer, _
                ByVal lNumRec As Integer, _
                ByVal bOptimize As Boolean, _
                ByRef tSettings As TypeAnalyzeSettings, _
                ByVal oSymbol As INSSymbol, _
                ByRef oVotedSignals As INSVotingSignals)
    Sub ClickVote(ByVal nButton As Short, _
                    ByVal nShift As Short, _
                  ByVal sStrategyID As String, _
                  ByVal sBlockId As String, _
                  ByVal oDP As INSDP, _
                  ByVal oSignals As INSVotingSignals, _
                  ByVal oSymbol As INSSymbol, _
                  ByVal nPeriodicity As enuPeriodicity, _
                  ByVal nCompression As Short, _
                  ByVal lRec As Integer, _
                  ByVal sStrategyPath As String)
    Sub ClickTrack(ByVal nButton As Short, _
                ByVal nShift As Short, _
              ByVal sUniqueID As String, _
              ByVal oDP As INSDP, _
              ByVal oSignals As INSVotingSignals, _
              ByVal nPeriodicity As enuPeriodicity, _
              ByVal nCompression As Short, _
              ByVal sName As String, _
              ByVal nType As enuTrackType)

    Sub Plot(ByVal sUniqueId As String, _
        ByVal sName As String, _
        ByVal oDP As INSDP, _
        ByVal nPeriodicity As enuPeriodicity, _
        ByVal nCompression As Short, _
        ByVal lStartRec As Integer, _
        ByVal lNumRec As Integer, _
        ByVal oSymbol As INSSymbol, _
        ByVal oSignals As INSVotingSignals, _
        ByVal oPlot As IOTSystemPlot, _
        ByVal oDisplaySettings As INSDisplaySettings)
    Sub GetCurrentStops(ByVal sUniqueId As String, _
        ByVal oDP As INSDP, _
        ByVal oSignals As INSVotingSignals, _
        ByVal oStopInfo As INSStopInfo)
    ''' <summary>
    ''' Parameter values come back as the Single() result, and their usability is reported
    ''' separately through the ByRef bValidParams flag rather than through the array.
    ''' </summary>
    Function GetParametersOfRightClickedItem(ByVal sUniqueId As String, ByVal sName As String, ByVal oSignals As INSVotingSignals, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bSystem As Boolean, ByRef bValidParams As Boolean) As Single()

#End Region


#Region "Obsolete"
    'Obsolete Interface, it is not used any longer
    Sub LoadSettings(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal sStrategyPassWord As String, ByVal oDB As Database, ByVal oADOConn As OleDbConnection) 'Obsolete

    ''' <summary>
    ''' Results come back through five ByRef outputs (signal date, entry date, advisor, closest stop
    ''' name and closest stop level) alongside the Boolean result.
    ''' </summary>
    Function CurrentOrderDetails(ByVal oDP As INSDP, ByVal oSignals As INSVotingSignals, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef dSignalDate As Date, ByRef dEntryDate As Date, ByRef nAdvisor As Integer, ByRef sClosestStop As String, ByRef fClosestStopLevel As Single) As Boolean 'Obsoleted, OTRunner
    Function MechanicalExits() As Boolean 'Obsoleted, everything is mechanical
    Function NoOptimization() As Boolean

#End Region

End Interface
