Option Strict Off
Option Explicit On

''' <summary>
''' Base of the strategy blocks. Serializable: the flowchart editor copies blocks through the
''' clipboard with a BinaryFormatter.
''' </summary>
<Serializable()> _
Public MustInherit Class CStrategyBlockBase

    ''' <summary>
    ''' Hands a block setting the user picked to the Strategy Finder: the setting's path, its field
    ''' type, whether to show the current values, and the range shown to start from.
    ''' </summary>
    Public Delegate Sub DelegateAddStrategyFinderParameter(ByVal asParam() As String, ByVal nType As enuFieldType, ByVal bDisplayValues As Boolean, _
                                                           ByVal fDisplayMin As Single, ByVal fDisplayMax As Single, ByVal fDisplayIncrement As Single)

    ''' <summary>
    ''' The block's kind (also the base of its unique ID), and what it shows on the flowchart.
    ''' </summary>
    Public MustOverride Function Name() As String
    Public MustOverride Function Description() As String
    Public MustOverride Property UniqueID() As String
    Public MustOverride ReadOnly Property Symbol() As String
    Public MustOverride ReadOnly Property Dirty() As Boolean
    Public MustOverride ReadOnly Property SettingsDate() As Date
    Public MustOverride ReadOnly Property AcceptsMultipleConnections() As Boolean
    Public MustOverride ReadOnly Property AllowedAsLastBlock() As Boolean

    Public MustOverride Sub LoadSettings(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal sStrategyPassWord As String)
    Public MustOverride Sub SaveSettings(ByVal sPath As String, ByVal bReSave As Boolean)
    Public MustOverride Sub DeleteSettings(ByVal sPath As String)
    ''' <summary>
    ''' Shows the block's settings; with delAddParam set, a setting picked is handed to it instead.
    ''' </summary>
    Public MustOverride Function EditSettingsEx(ByVal sProfileName As String, ByVal sPath As String, ByVal delAddParam As DelegateAddStrategyFinderParameter) As Boolean
    ''' <summary>
    ''' Tells the block's vote on bar lRec (the vote probe's double-click).
    ''' </summary>
    Public MustOverride Sub ClickVote(ByVal nButton As Short, ByVal nShift As Short, ByVal sStrategyID As String, ByVal sBlockId As String, _
                                      ByVal oDP As CNSDPBase, ByVal oResult As CVotingResultBase, ByVal oSignals As CVotingSignalsBase, ByVal oSymbol As INSSymbol, _
                                      ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal lRec As Integer, ByVal sStrategyPath As String)

End Class
