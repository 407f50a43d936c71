Option Strict Off
Option Explicit On

Imports ObroVia

' The blocks of the flowchart. Each is created by its ProgID (OTVotingEngine2009.<class>).

''' <summary>
''' Tests the trading systems and passes on the signals of those that qualify.
''' </summary>
<Serializable()> _
Public Class CBlockSystemTesting
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MinTrades", "MinWinPct"}, New Single() {10, 50})
    End Sub

    Public Overrides Function Name() As String
        Return "Systems"
    End Function

End Class

''' <summary>
''' Keeps the best-performing systems of its input.
''' </summary>
<Serializable()> _
Public Class CBlockSystemRanking
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"TopSystems"}, New Single() {5})
    End Sub

    Public Overrides Function Name() As String
        Return "Performance"
    End Function

End Class

''' <summary>
''' Votes the signals of its inputs into one vote line.
''' </summary>
<Serializable()> _
Public Class CBlockClassicOTVoting
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MinVotes"}, New Single() {2})
    End Sub

    Public Overrides Function Name() As String
        Return "Vote"
    End Function

    Public Overrides ReadOnly Property AcceptsMultipleConnections() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' The ARM2 R2 voting.
''' </summary>
<Serializable()> _
Public Class CBlockClassicARM2R2Voting
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MinVotes"}, New Single() {2})
    End Sub

    Public Overrides Function Name() As String
        Return "ARM2R2"
    End Function

    Public Overrides ReadOnly Property AcceptsMultipleConnections() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' The ARM2 R3 voting.
''' </summary>
<Serializable()> _
Public Class CBlockClassicARM2R3Voting
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MinVotes"}, New Single() {2})
    End Sub

    Public Overrides Function Name() As String
        Return "ARM2R3"
    End Function

    Public Overrides ReadOnly Property AcceptsMultipleConnections() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' Passes a vote on once it is confirmed.
''' </summary>
<Serializable()> _
Public Class CBlockClassicConfirmation
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"ConfirmBars"}, New Single() {1})
    End Sub

    Public Overrides Function Name() As String
        Return "Confirm"
    End Function

End Class

''' <summary>
''' Filters the votes of its input.
''' </summary>
<Serializable()> _
Public Class CBlockFilter
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"Periods"}, New Single() {14})
    End Sub

    Public Overrides Function Name() As String
        Return "Filter"
    End Function

End Class

''' <summary>
''' Turns the votes into orders with their stops and exits.
''' </summary>
<Serializable()> _
Public Class CBlockStops
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"StopLossPct", "ProfitTargetPct"}, New Single() {5, 10})
    End Sub

    Public Overrides Function Name() As String
        Return "Orders"
    End Function

    Public Overrides ReadOnly Property AllowedAsLastBlock() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' Applies the profile's trade plan to the votes.
''' </summary>
<Serializable()> _
Public Class CBlockTradePlans
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MaxBars"}, New Single() {20})
    End Sub

    Public Overrides Function Name() As String
        Return "TradePlans"
    End Function

    Public Overrides ReadOnly Property AllowedAsLastBlock() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' The Fulcrum block.
''' </summary>
<Serializable()> _
Public Class CBlockFulcrum
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"Periods"}, New Single() {10})
    End Sub

    Public Overrides Function Name() As String
        Return "Fulcrum"
    End Function

End Class

''' <summary>
''' Scores the signals with a neural net.
''' </summary>
<Serializable()> _
Public Class CBlockScoring
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MinScore"}, New Single() {50})
    End Sub

    Public Overrides Function Name() As String
        Return "NNScore"
    End Function

End Class

''' <summary>
''' Signals found by a genetic algorithm.
''' </summary>
<Serializable()> _
Public Class CBlockGASignals
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"Generations"}, New Single() {10})
    End Sub

    Public Overrides Function Name() As String
        Return "GASignals"
    End Function

End Class

''' <summary>
''' The consensus of its inputs.
''' </summary>
<Serializable()> _
Public Class CBlockConsensus
    Inherits CBlockBase

    Public Sub New()
        MyBase.New(New String() {"MinAgree"}, New Single() {2})
    End Sub

    Public Overrides Function Name() As String
        Return "Consensus"
    End Function

    Public Overrides ReadOnly Property AcceptsMultipleConnections() As Boolean
        Get
            Return True
        End Get
    End Property

End Class

''' <summary>
''' What the NSP blocks share.
''' </summary>
<Serializable()> _
Public MustInherit Class CBlockNSPBase
    Inherits CBlockBase

    Protected Sub New()
        MyBase.New(New String() {"Periods"}, New Single() {20})
    End Sub

End Class

''' <summary>
''' The NSP-31 block.
''' </summary>
<Serializable()> _
Public Class CBlockNSP
    Inherits CBlockNSPBase

    Public Overrides Function Name() As String
        Return "NSP31"
    End Function

End Class

''' <summary>
''' The NSP-33 block.
''' </summary>
<Serializable()> _
Public Class CBlockNSP33
    Inherits CBlockNSPBase

    Public Overrides Function Name() As String
        Return "NSP33"
    End Function

End Class

''' <summary>
''' The NSP-35 block.
''' </summary>
<Serializable()> _
Public Class CBlockNSP35
    Inherits CBlockNSPBase

    Public Overrides Function Name() As String
        Return "NSP35"
    End Function

End Class
