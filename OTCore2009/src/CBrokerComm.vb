Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' What a broker library tells the program's focus list: the position each symbol stands in. The
''' program keeps no focus list of its own, so the positions are held here, by symbol.
''' </summary>
Public Class CBrokerComm
    Implements INSBrokerComm

    Public ReadOnly Positions As New Dictionary(Of String, enuOrderTransactions)(StringComparer.OrdinalIgnoreCase)

    Public Sub SetPositionInFL(ByVal sSymbol As String, ByVal nPosition As enuOrderTransactions) Implements INSBrokerComm.SetPositionInFL
        Positions(sSymbol) = nPosition
    End Sub

    Public Sub PlotSecurity(ByVal oSymbol As INSSymbol) Implements INSBrokerComm.PlotSecurity
    End Sub

    Public Sub ResetAllPositionsInFL() Implements INSBrokerComm.ResetAllPositionsInFL
    End Sub

End Class
