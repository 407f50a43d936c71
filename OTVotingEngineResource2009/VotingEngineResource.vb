Option Strict Off
Option Explicit On

''' <summary>
''' The voting engine's resources: the flowchart editor's drag cursor (a blank placeholder cursor).
''' </summary>
Public Class VotingEngineResource
End Class

Public Module modVotingEngineResource
    ''' <summary>
    ''' The drag cursor's name among this assembly's resources.
    ''' </summary>
    Public Const DRAG_CURSOR_PATH As String = "OTVotingEngineResource2009.Drag.cur"
End Module
