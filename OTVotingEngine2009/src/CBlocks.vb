Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia
Imports OTVBA2009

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

    ''' <summary>
    ''' The systems are the program's system scripts (VBA\Systems, compiled with the global scripts):
    ''' each gives one signal code a bar for the series in SymbolData. A system qualifies with at
    ''' least MinTrades trades of its own and MinWinPct percent of them won.
    ''' </summary>
    Friend Overrides Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Dim aanSystems As New List(Of Integer())
        Dim sMsg As String = ""
        CIDE.GetInstance().Compile(enuVBACompileProject.enuCompileGlobal, "", False, False, True, False, Date.MinValue, sMsg)
        If sMsg.Length > 0 Then Log(sMsg)
        ' The global scripts' project.
        Dim oCompiler As CVBCompiler = CIDE.GetInstance().GetCompiler("Global")
        If oCompiler Is Nothing OrElse Not oCompiler.Compiled Then Return aanSystems
        OTLanguage2009._modMain.SymbolData = oDP
        For Each sFile As String In CIDE.GetScriptFiles(enumVBAScriptType.enuSystem)
            Dim sName As String = CIDE.ScriptNameFix(Path.GetFileNameWithoutExtension(sFile))
            Dim oResult As Object = Nothing
            If Not oCompiler.InvokeIntoAssembly("_mod" & sName, sName, True, New Object() {}, oResult) OrElse Not TypeOf oResult Is Array Then Continue For
            Dim anSig() As Integer = CType(oResult, Array).Cast(Of Object)().Select(Function(v) CInt(v)).ToArray()
            ReDim Preserve anSig(oDP.NumRec - 1)
            Dim afProfits As New List(Of Single)
            Trades(oDP, anSig, 0, 0, afProfits)
            If afProfits.Count >= Setting("MinTrades") AndAlso afProfits.Where(Function(f) f > 0).Count() * 100 >= Setting("MinWinPct") * afProfits.Count Then aanSystems.Add(anSig)
        Next
        Return aanSystems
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

    ''' <summary>
    ''' Each input votes the way of its last entry until its exit. The vote line is long while at least
    ''' MinVotes inputs vote long and more of them than short (short alike), else out; it signals
    ''' each change.
    ''' </summary>
    Friend Overrides Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Dim anVote(oDP.NumRec - 1) As Integer
        Dim anState(aanInputs.Count - 1) As Integer
        Dim nLast As Integer = enuSignals.enuSignalsExit
        For nRec As Integer = 0 To oDP.NumRec - 1
            For i As Integer = 0 To aanInputs.Count - 1
                If (aanInputs(i)(nRec) And 3) <> 0 Then
                    anState(i) = aanInputs(i)(nRec) And 3
                ElseIf (aanInputs(i)(nRec) And enuSignals.enuSignalsExit) <> 0 Then
                    anState(i) = 0
                End If
            Next
            Dim nLong As Integer = anState.Count(Function(n) n = 1), nShort As Integer = anState.Count(Function(n) n = 2)
            Dim nVote As Integer = If(nLong >= Setting("MinVotes") AndAlso nLong > nShort, 1, If(nShort >= Setting("MinVotes") AndAlso nShort > nLong, 2, enuSignals.enuSignalsExit))
            If nVote <> nLast Then anVote(nRec) = nVote
            nLast = nVote
        Next
        Return New List(Of Integer()) From {anVote}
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

    ''' <summary>
    ''' A signal is passed on ConfirmBars bars later when its input gives none in between.
    ''' </summary>
    Friend Overrides Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Dim aanOut As New List(Of Integer())
        Dim nBars As Integer = CInt(Setting("ConfirmBars"))
        For Each anIn As Integer() In aanInputs
            Dim anOut(oDP.NumRec - 1) As Integer
            For nRec As Integer = 0 To oDP.NumRec - 1 - nBars
                If anIn(nRec) <> 0 AndAlso Enumerable.Range(nRec + 1, nBars).All(Function(n) anIn(n) = 0) Then anOut(nRec + nBars) = anIn(nRec)
            Next
            aanOut.Add(anOut)
        Next
        Return aanOut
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

    ''' <summary>
    ''' A close above its average over Periods bars is bullish, below it bearish (the script language's
    ''' AVG): a long entry passes only above the average, a short only below; exits pass.
    ''' </summary>
    Friend Overrides Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Dim aanOut As New List(Of Integer())
        Dim nPeriods As Integer = Math.Max(1, CInt(Setting("Periods")))
        For Each anIn As Integer() In aanInputs
            Dim anOut() As Integer = CType(anIn.Clone(), Integer())
            For nRec As Integer = 0 To oDP.NumRec - 1
                Dim fAverage As Double = Enumerable.Range(Math.Max(0, nRec - nPeriods + 1), Math.Min(nRec + 1, nPeriods)).Average(Function(n) oDP.Close(n))
                If ((anIn(nRec) And 3) = 1 AndAlso oDP.Close(nRec) <= fAverage) OrElse ((anIn(nRec) And 3) = 2 AndAlso oDP.Close(nRec) >= fAverage) Then
                    anOut(nRec) = anIn(nRec) And enuSignals.enuSignalsExit
                End If
            Next
            aanOut.Add(anOut)
        Next
        Return aanOut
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

    ''' <summary>
    ''' Trades the votes, each closed by the next vote, its stop loss or its profit target (percent).
    ''' </summary>
    Friend Overrides Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Return aanInputs.Select(Function(anIn) Trades(oDP, anIn, Setting("StopLossPct"), Setting("ProfitTargetPct"), New List(Of Single))).ToList()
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

    ''' <summary>
    ''' Trades the votes' entries by the strategy's trade plan (its orders' signal bars); without a plan
    ''' each trade is closed by the next vote.
    ''' </summary>
    Friend Overrides Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Dim aanOut As New List(Of Integer())
        For Each anIn As Integer() In aanInputs
            Dim anSig() As Integer = anIn.Select(Function(n) n And 3).ToArray()
            Dim aoOrders() As COrderStrategy = Nothing
            If goVote.ApplyTradePlan(sStrategy, oDP, anSig, New TypeTradeCommissions, aoOrders) = 0 Then
                aanOut.Add(Trades(oDP, anIn, 0, 0, New List(Of Single)))
                Continue For
            End If
            Dim anOut(oDP.NumRec - 1) As Integer
            For Each oOrder As COrderStrategy In aoOrders
                anOut(oOrder.nSigEntryRec) = anOut(oOrder.nSigEntryRec) Or If(oOrder.bLong, 1, 2)
                If oOrder.nSigExitRec > oOrder.nSigEntryRec AndAlso oOrder.nSigExitRec < oDP.NumRec Then anOut(oOrder.nSigExitRec) = anOut(oOrder.nSigExitRec) Or enuSignals.enuSignalsExit
            Next
            aanOut.Add(anOut)
        Next
        Return aanOut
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
