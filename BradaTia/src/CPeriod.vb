Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' A time frame: a periodicity and its compression (5 and minutes make 5-minute bars). Periods
''' sort by periodicity, then compression, so a sorted list of them runs from the shortest.
''' </summary>
Public Class CPeriod
    Implements IComparable

    Public Enum enuCPeriodDescription
        Standard = 0
    End Enum

    Public Sub New(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Periodicity = nPeriodicity
        Compression = nCompression
    End Sub

    Public Property Periodicity() As enuPeriodicity
    Public Property Compression() As Short
    ''' <summary>
    ''' True when strategies are analysed in this time frame.
    ''' </summary>
    Public Property Analyze() As Boolean

    Public ReadOnly Property Description() As String
        Get
            Return GetDescription(Periodicity, Compression)
        End Get
    End Property

    ''' <summary>
    ''' Ticks and minutes are intraday; days and longer are not.
    ''' </summary>
    Public Shared Function IsIntradayPeriodicity(ByVal nPeriodicity As enuPeriodicity) As Boolean
        Return nPeriodicity = enuPeriodicity.enuPeriodTicks OrElse nPeriodicity = enuPeriodicity.enuPeriodMinutes
    End Function

    ''' <summary>
    ''' "Daily", "Weekly", ... for compression 1 of daily and longer; otherwise the compression comes
    ''' first: "5 Minute", "100 Tick", "2 Weekly".
    ''' </summary>
    Public Shared Function GetDescription(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, Optional ByVal nType As enuCPeriodDescription = enuCPeriodDescription.Standard) As String
        Dim sName As String = PeriodName(nPeriodicity)
        If nCompression = 1 AndAlso Not IsIntradayPeriodicity(nPeriodicity) Then Return sName
        Return nCompression & " " & sName
    End Function

    ''' <summary>
    ''' Reads a description made by GetDescription back; False when sText is none.
    ''' </summary>
    Public Shared Function GetTimeframe(ByVal sText As String, ByVal nType As enuCPeriodDescription, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short) As Boolean
        Dim asParts() As String = Trim(sText).Split(" "c)
        Dim sName As String = asParts(asParts.Length - 1)
        Dim nValue As Short = 1

        If asParts.Length > 2 OrElse (asParts.Length = 2 AndAlso Not Short.TryParse(asParts(0), nValue)) Then Return False
        For Each nPeriod As enuPeriodicity In {enuPeriodicity.enuPeriodTicks, enuPeriodicity.enuPeriodMinutes, enuPeriodicity.enuPeriodDaily, enuPeriodicity.enuPeriodWeekly, enuPeriodicity.enuPeriodMonthly, enuPeriodicity.enuPeriodQuarterly, enuPeriodicity.enuPeriodYearly}
            If String.Equals(PeriodName(nPeriod), sName, StringComparison.OrdinalIgnoreCase) Then
                nPeriodicity = nPeriod
                nCompression = nValue
                Return True
            End If
        Next
        Return False
    End Function

    Private Shared Function PeriodName(ByVal nPeriodicity As enuPeriodicity) As String
        Select Case nPeriodicity
            Case enuPeriodicity.enuPeriodTicks : Return "Tick"
            Case enuPeriodicity.enuPeriodMinutes : Return "Minute"
            Case enuPeriodicity.enuPeriodDaily : Return "Daily"
            Case enuPeriodicity.enuPeriodWeekly : Return "Weekly"
            Case enuPeriodicity.enuPeriodMonthly : Return "Monthly"
            Case enuPeriodicity.enuPeriodQuarterly : Return "Quarterly"
            Case enuPeriodicity.enuPeriodYearly : Return "Yearly"
            Case Else : Return nPeriodicity.ToString()
        End Select
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As CPeriod = CType(obj, CPeriod)
        If Periodicity <> oOther.Periodicity Then Return Periodicity.CompareTo(oOther.Periodicity)
        Return Compression.CompareTo(oOther.Compression)
    End Function

End Class
