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

End Class
