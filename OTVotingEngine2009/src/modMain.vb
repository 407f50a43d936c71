Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The voting engine's globals and the helpers its pieces share.
''' </summary>
Public Module modMain

    Friend goSecurity As New CSecurity

    ''' <summary>
    ''' The program's strategy manager; the start creates it.
    ''' </summary>
    Public goVote As CStrategyManager

    Friend Const ALLSTRATEGIES As String = "All Strategies"

    ''' <summary>
    ''' The vote a signal code stands for: a buy, a sell, or neutral.
    ''' </summary>
    Friend Function SignalEnum(ByVal nSignal As Integer) As enuSignals
        If (nSignal And enuSignals.enuSignalsLong) <> 0 Then Return enuSignals.BuySignal
        If (nSignal And enuSignals.enuSignalsShort) <> 0 Then Return enuSignals.SellSignal
        Return enuSignals.NeutalSignal
    End Function

End Module
