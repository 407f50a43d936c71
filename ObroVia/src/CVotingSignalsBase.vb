Option Strict Off
Option Explicit On

''' <summary>
''' Base of a strategy's voted signals; the symbol they belong to is set when the strategy runs on
''' another symbol.
''' </summary>
Public MustInherit Class CVotingSignalsBase

    Public MustOverride Sub SetSymbol(ByVal sSymbol As String)
    Public MustOverride Sub SetCountry(ByVal sCountry As String)
    Public MustOverride Sub SetExchange(ByVal sExchange As String)
    Public MustOverride Sub SetSymbolType(ByVal nSymbolType As enuSymbolType)

    ''' <summary>
    ''' The block (or strategy) the signals belong to, and the signals of the blocks that feed it.
    ''' </summary>
    Public MustOverride ReadOnly Property UniqueID() As String
    Public MustOverride ReadOnly Property NumChildSignals() As Integer
    Public MustOverride Function ChildSignals(ByVal nIndex As Integer) As CVotingSignalsBase
    ''' <summary>
    ''' The signals of block sUniqueId, this one's or a feeding block's; Nothing when there are none.
    ''' </summary>
    Public MustOverride Function GetSignals(ByVal sUniqueId As String) As CVotingSignalsBase
    ''' <summary>
    ''' The vote line of a time frame: signal codes, their bars and scores; returns their number.
    ''' </summary>
    Public MustOverride Function VotedSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef anSig() As Integer, ByRef anRec() As Integer, ByRef anLongScore() As Short, ByRef anShortScore() As Short) As Integer
    Public MustOverride Function NumTracks(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
    ''' <summary>
    ''' Track nIndex (a system's signals) of a time frame; returns the number of its signals.
    ''' </summary>
    Public MustOverride Function TrackSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nIndex As Integer, ByRef sSystemName As String, ByRef bPassed As Boolean, ByRef bForced As Boolean, ByRef nSystemPeriodicity As enuPeriodicity, ByRef nSystemCompression As Short, ByRef anSig() As Integer, ByRef anRec() As Integer, ByRef lColor As Integer) As Integer
    ''' <summary>
    ''' The orders of a time frame (Nothing when there are none); returns their number.
    ''' </summary>
    Public MustOverride Function GetOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef atOrders() As COrderStrategy) As Integer

End Class
