' Holds one symbol's pattern-analysis output: identity details fixed at construction, a
' replaceable results array, and a table of per-pattern analysis dates keyed by pattern name.
' SaveAnalysisStats inserts or updates an entry, DeleteStat drops it, GetStatInfo reads it back,
' and Statistics exposes the stored entries. The table's string keys use the default
' case-sensitive comparison, so callers must spell pattern names consistently.
Imports ObroVia
Imports ObroVia.CPatternBase

Friend Class CPatternResult
    Private mnSymbolIndex As Integer
    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymbolType As enuSymbolType
    Private mnPeriodicity As enuPeriodicity
    Private mnCompression As Short
    Private matResults() As TypePatternResult

    ''' <summary>
    ''' Maps pattern name to its CPatternStatistic; it is filled only through SaveAnalysisStats.
    ''' </summary>
    Private mcolStats As System.Collections.Hashtable

    Public Sub New(ByVal nSymbolIndex As Integer, _
    ByVal sSymbol As String, _
    ByVal sCountry As String, _
    ByVal sExchange As String, _
    ByVal nSymbolType As enuSymbolType, _
    ByVal nPeriodicity As enuPeriodicity, _
    ByVal nCompression As Short, _
    ByVal atResults() As TypePatternResult, _
    ByVal nNumPatterns As Integer)

        mnSymbolIndex = nSymbolIndex
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        ' nNumPatterns is only an initial capacity, and the table grows past it as needed.
        mcolStats = New Hashtable(nNumPatterns)

        ' The array reference is stored as is, so later changes the caller makes to its elements
        ' show through Results.
        matResults = atResults
    End Sub
    Public ReadOnly Property SymbolIndex() As Integer
        Get
            SymbolIndex = mnSymbolIndex
        End Get
    End Property
    Public ReadOnly Property Symbol() As String
        Get
            Symbol = msSymbol
        End Get
    End Property
    Public ReadOnly Property Country() As String
        Get
            Country = msCountry
        End Get
    End Property
    Public ReadOnly Property Exchange() As String
        Get
            Exchange = msExchange
        End Get
    End Property
    Public ReadOnly Property SymbolType() As enuSymbolType
        Get
            SymbolType = mnSymbolType
        End Get
    End Property
    Public ReadOnly Property Periodicity() As enuPeriodicity
        Get
            Periodicity = mnPeriodicity
        End Get
    End Property
    Public ReadOnly Property Compression() As Short
        Get
            Compression = mnCompression
        End Get
    End Property
    Public Property Results() As TypePatternResult()
        Get
            Return matResults
        End Get
        Set(ByVal Value As TypePatternResult())
            matResults = Value
        End Set
    End Property
    Public ReadOnly Property Statistics() As System.Collections.ICollection
        Get
            ' Values is a live view, so enumerating it while SaveAnalysisStats adds a new pattern
            ' or DeleteStat removes one breaks the enumeration.
            Return mcolStats.Values
        End Get
    End Property
    ' Save/Delete statistics information
    ' Update "last analyzed" as well
    Public Sub SaveAnalysisStats(ByVal sPatternName As String, ByVal dLastBarDate As Date, ByVal dAnalysisDate As Date)
        Dim cStat As CPatternStatistic

        ' Hashtable.Item returns Nothing for an absent key instead of throwing, which the
        ' following test relies on.
        cStat = CType(mcolStats.Item(sPatternName), CPatternStatistic)
        If cStat Is Nothing Then
            mcolStats.Add(sPatternName, New CPatternStatistic(sPatternName, dLastBarDate, dAnalysisDate))
        Else
            ' The existing object is updated in place, so references already taken from Statistics
            ' see the new dates.
            cStat.LastBarDate = dLastBarDate
            cStat.LastAnalyzed = dAnalysisDate
        End If
    End Sub
    Public Sub DeleteStat(ByVal sPatternName As String)
        ' Removing a name that is not present does nothing.
        mcolStats.Remove(sPatternName)
    End Sub
    Public Function GetStatInfo(ByVal sPatternName As String, ByRef dLastBarDate As Date, ByRef dLastAnalyzed As Date) As Boolean
        Dim cStat As CPatternStatistic

        cStat = CType(mcolStats.Item(sPatternName), CPatternStatistic)
        If cStat Is Nothing Then
            ' On a miss both outputs become DateTime.MinValue, so callers can test the dates as
            ' well as the False result.
            dLastBarDate = System.DateTime.MinValue
            dLastAnalyzed = System.DateTime.MinValue
            Return False
        Else
            dLastBarDate = cStat.LastBarDate
            dLastAnalyzed = cStat.LastAnalyzed
            Return True
        End If
    End Function
End Class
