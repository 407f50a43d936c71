Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Creates the strategy blocks and plottable objects by their ProgID: the voting engine's own
''' blocks from this library, plug-ins (SDK blocks, indicators) as COM would.
''' </summary>
Public Class CVotingEngineLib

    Public Shared Function CreateStrategyBlock(ByVal sProgID As String) As CStrategyBlockBase
        Dim oType As Type = GetType(CVotingEngineLib).Assembly.GetType(sProgID, False, True)
        If oType IsNot Nothing Then Return CType(Activator.CreateInstance(oType), CStrategyBlockBase)
        Return CType(CreateObject(sProgID), CStrategyBlockBase)
    End Function

    Public Shared Function CreatePlottableObject(ByVal sProgID As String) As Object
        Return CreateObject(sProgID)
    End Function

End Class
