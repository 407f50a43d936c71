Option Strict Off
Option Explicit On

''' <summary>
''' Base of the strategy blocks.
''' </summary>
Public MustInherit Class CStrategyBlockBase

    ''' <summary>
    ''' Adds a parameter of a block to the Strategy Finder's list.
    ''' </summary>
    Public Delegate Sub DelegateAddStrategyFinderParameter(ByVal sName As String, ByVal sDescription As String, ByVal vValue As Object)

End Class
