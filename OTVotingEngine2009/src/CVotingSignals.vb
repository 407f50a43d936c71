Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The signals of a strategy or of one of its blocks, per time frame: the vote line (signal codes,
''' their bars, long and short scores), the tracks (each system's signals) and the orders; and the
''' signals of the blocks that feed it, by their unique ID.
''' </summary>
Public Class CVotingSignals
    Inherits CVotingSignalsBase

    ''' <summary>
    ''' One system's track: its name, its passed and forced flags, its colour, and its signal codes
    ''' with the bar of each, index for index.
    ''' </summary>
    Private Class CTrack
        Public sName As String
        Public bPassed As Boolean
        Public bForced As Boolean
        Public nColor As Integer
        Public anSig() As Integer
        Public anRec() As Integer
    End Class

    ''' <summary>
    ''' Holds everything stored for one periodicity and compression. The four vote arrays start
    ''' empty, so VotedSignals returns 0 before SetVoteLine. aoOrders stays Nothing until SetOrders.
    ''' </summary>
    Private Class CTimeFrame
        Public anSig() As Integer = New Integer() {}
        Public anRec() As Integer = New Integer() {}
        Public anLongScore() As Short = New Short() {}
        Public anShortScore() As Short = New Short() {}
        Public colTracks As New List(Of CTrack)
        Public aoOrders() As COrderStrategy
    End Class

    Private msUniqueID As String
    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymbolType As enuSymbolType
    ''' <summary>
    ''' Keyed by periodicity number and compression joined with "/". For example, compression 5 ends
    ''' the key in "/5".
    ''' </summary>
    Private mcolTimeFrames As New Dictionary(Of String, CTimeFrame)
    ''' <summary>
    ''' The signals of feeding blocks, in the order they were added; GetSignals searches them depth
    ''' first.
    ''' </summary>
    Private mcolChildren As New List(Of CVotingSignals)

    Public Sub New(ByVal sUniqueID As String)
        msUniqueID = sUniqueID
    End Sub

    ''' <summary>
    ''' Adds an empty entry the first time a time frame is asked for. Every getter below therefore
    ''' also creates the entry for any time frame it is queried about.
    ''' </summary>
    Private Function TimeFrame(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CTimeFrame
        Dim sKey As String = CInt(nPeriodicity) & "/" & nCompression
        If Not mcolTimeFrames.ContainsKey(sKey) Then mcolTimeFrames(sKey) = New CTimeFrame
        Return mcolTimeFrames(sKey)
    End Function

    Public Overrides ReadOnly Property UniqueID() As String
        Get
            Return msUniqueID
        End Get
    End Property

    ''' <summary>
    ''' Adds the signals of a block that feeds this one.
    ''' </summary>
    Public Sub AddChild(ByVal oSignals As CVotingSignals)
        ' Nothing stops a duplicate; a child added twice counts twice in NumChildSignals and is
        ' searched twice.
        mcolChildren.Add(oSignals)
    End Sub

    Public Overrides ReadOnly Property NumChildSignals() As Integer
        Get
            Return mcolChildren.Count
        End Get
    End Property

    Public Overrides Function ChildSignals(ByVal nIndex As Integer) As CVotingSignalsBase
        Return mcolChildren(nIndex)
    End Function

    ''' <summary>
    ''' The ID test ignores case. This object is checked first, then each child's whole subtree in
    ''' the order added, so the first match in that order wins. Returns Nothing when no node
    ''' matches.
    ''' </summary>
    Public Overrides Function GetSignals(ByVal sUniqueId As String) As CVotingSignalsBase
        If String.Compare(msUniqueID, sUniqueId, True) = 0 Then Return Me
        For Each oChild As CVotingSignals In mcolChildren
            Dim oFound As CVotingSignalsBase = oChild.GetSignals(sUniqueId)
            If oFound IsNot Nothing Then Return oFound
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clones each input, then trims or pads all four to nNumSignals with ReDim Preserve. For
    ''' example, 100-long inputs with nNumSignals 3 keep entries 0 to 2, and a count above the input
    ''' length pads with zeros. nNumSignals 0 leaves four empty arrays.
    ''' </summary>
    Public Sub SetVoteLine(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumSignals As Integer, ByVal anSig() As Integer, ByVal anRec() As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short)
        With TimeFrame(nPeriodicity, nCompression)
            .anSig = CType(anSig.Clone(), Integer())
            .anRec = CType(anRec.Clone(), Integer())
            .anLongScore = CType(anLongScore.Clone(), Short())
            .anShortScore = CType(anShortScore.Clone(), Short())
            ReDim Preserve .anSig(nNumSignals - 1), .anRec(nNumSignals - 1), .anLongScore(nNumSignals - 1), .anShortScore(nNumSignals - 1)
        End With
    End Sub

    ''' <summary>
    ''' Hands out the stored arrays themselves. The returned count is the length of anSig, which
    ''' equals the other three because SetVoteLine sizes all four alike.
    ''' </summary>
    Public Overrides Function VotedSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef anSig() As Integer, ByRef anRec() As Integer, ByRef anLongScore() As Short, ByRef anShortScore() As Short) As Integer
        With TimeFrame(nPeriodicity, nCompression)
            anSig = .anSig
            anRec = .anRec
            anLongScore = .anLongScore
            anShortScore = .anShortScore
            Return .anSig.Length
        End With
    End Function

    ''' <summary>
    ''' Always appends a new track, even when a track of that name already exists. The two arrays
    ''' are cloned and sized to nNumSignals, as in SetVoteLine.
    ''' </summary>
    Public Sub AddSystem(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sSystem As String, ByVal bPassed As Boolean, ByVal bForced As Boolean, ByVal nColor As Integer, ByVal nNumSignals As Integer, ByVal anSig() As Integer, ByVal anRec() As Integer)
        Dim oTrack As New CTrack With {.sName = sSystem, .bPassed = bPassed, .bForced = bForced, .nColor = nColor, .anSig = CType(anSig.Clone(), Integer()), .anRec = CType(anRec.Clone(), Integer())}
        ReDim Preserve oTrack.anSig(nNumSignals - 1), oTrack.anRec(nNumSignals - 1)
        TimeFrame(nPeriodicity, nCompression).colTracks.Add(oTrack)
    End Sub

    Public Overrides Function NumTracks(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
        Return TimeFrame(nPeriodicity, nCompression).colTracks.Count
    End Function

    ''' <summary>
    ''' Tracks keep no time frame of their own, so the system periodicity and compression come back
    ''' as the time frame asked for. An nIndex outside 0 to NumTracks - 1 throws from the list.
    ''' </summary>
    Public Overrides Function TrackSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nIndex As Integer, ByRef sSystemName As String, ByRef bPassed As Boolean, ByRef bForced As Boolean, ByRef nSystemPeriodicity As enuPeriodicity, ByRef nSystemCompression As Short, ByRef anSig() As Integer, ByRef anRec() As Integer, ByRef lColor As Integer) As Integer
        With TimeFrame(nPeriodicity, nCompression).colTracks(nIndex)
            sSystemName = .sName
            bPassed = .bPassed
            bForced = .bForced
            nSystemPeriodicity = nPeriodicity
            nSystemCompression = nCompression
            anSig = .anSig
            anRec = .anRec
            lColor = .nColor
            Return .anSig.Length
        End With
    End Function

    ''' <summary>
    ''' Copies the first nNumOrders references into a new array. With nNumOrders 0 it stores an
    ''' empty array, so GetOrders then returns 0.
    ''' </summary>
    Public Sub SetOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumOrders As Integer, ByVal atOrders() As COrderStrategy)
        Dim aoOrders(nNumOrders - 1) As COrderStrategy
        Array.Copy(atOrders, aoOrders, nNumOrders)
        TimeFrame(nPeriodicity, nCompression).aoOrders = aoOrders
    End Sub

    ''' <summary>
    ''' Returns 0 both before any SetOrders, while the array is Nothing, and after an empty one. The
    ''' stored array itself is handed out.
    ''' </summary>
    Public Overrides Function GetOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef atOrders() As COrderStrategy) As Integer
        atOrders = TimeFrame(nPeriodicity, nCompression).aoOrders
        Return IIf(atOrders Is Nothing, 0, atOrders.Length)
    End Function

    Public Overrides Sub SetSymbol(ByVal sSymbol As String)
        msSymbol = sSymbol
    End Sub

    Public Overrides Sub SetCountry(ByVal sCountry As String)
        msCountry = sCountry
    End Sub

    Public Overrides Sub SetExchange(ByVal sExchange As String)
        msExchange = sExchange
    End Sub

    Public Overrides Sub SetSymbolType(ByVal nSymbolType As enuSymbolType)
        mnSymbolType = nSymbolType
    End Sub

End Class
