Option Strict Off
Option Explicit On

''' <summary>
''' Base of the chart patterns that the pattern libraries hold (ZennoDex, OTPatternsThree2009): a
''' pattern finds its occurrences in a series' bars; the pattern engine rates and keeps them.
''' </summary>
Public MustInherit Class CPatternBase
    Inherits CPlottableBase

    ''' <summary>
    ''' One occurrence of a pattern: its bars, direction and, once rated, its strength with the
    ''' hits and average profit of the pattern's earlier occurrences in the series.
    ''' </summary>
    <System.Runtime.InteropServices.Guid(TypePatternResult_GUID)> _
    Public Structure TypePatternResult
        Public sPatternID As String
        ''' <summary>
        ''' The sub-pattern found (CSubPatternSettings.PatternCode).
        ''' </summary>
        Public sPatternCode As String
        Public nStartRec As Integer
        Public nEndRec As Integer
        Public dStartDate As Date
        Public dEndDate As Date
        Public nDirection As enuSignalSign
        Public nStrength As enuPatternPower
        Public nHits As Integer
        Public fProfit As Single
    End Structure

    Public MustOverride ReadOnly Property UniqueID() As String

    Public MustOverride ReadOnly Property ShortName() As String

    ''' <summary>
    ''' The codes of the sub-patterns the pattern finds.
    ''' </summary>
    Public MustOverride ReadOnly Property PatternCodes() As String()

    Public Overrides ReadOnly Property PlotType() As enuPlotType
        Get
            Return enuPlotType.Pattern
        End Get
    End Property

    ''' <summary>
    ''' The occurrences of the pattern in the series' bars, in the order of their last bars; their
    ''' strength is left for the engine to rate.
    ''' </summary>
    Public MustOverride Function Analyze(ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase) As TypePatternResult()

End Class
