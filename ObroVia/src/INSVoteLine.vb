' Exposes the read side of a vote line for one periodicity/compression pair: voted-signal arrays,
' orders and statistics. All five members match INSVotingSignals signatures exactly, so a class
' implementing both interfaces can map each pair to one method with a two-target Implements
' clause.
Imports System.Runtime.InteropServices

<Guid("1AD75FE4-53E7-40C1-8E5D-FB4681104F3E")>
Public Interface INSVoteLine

    Function NumVotedSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
    Function VotedSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef anSig() As Integer, ByRef anRec() As Integer, ByRef anLongScore() As Short, ByRef anShortScore() As Short) As Integer
    Function NumOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
    Function GetOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef atOrders() As COrderStrategy) As Integer
    Sub VotedStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tStats As TSTATS)

End Interface
