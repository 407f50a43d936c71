Option Strict Off
Option Explicit On

Imports BradaTia

''' <summary>
''' The voting engine's globals.
''' </summary>
Public Module modMain

    Friend goSecurity As New CSecurity

    ''' <summary>
    ''' The program's strategy manager; the start creates it.
    ''' </summary>
    Public goVote As CStrategyManager

End Module
