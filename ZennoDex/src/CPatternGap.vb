Option Strict Off

Imports ObroVia

''' <summary>
''' The gap: a bar that opens its range beyond the bar before, all of it above that bar's high (a gap
''' up, "GAPUP", long) or below its low (a gap down, "GAPDN", short).
''' </summary>
<ComClass(CPatternGapClassId, CPatternGapInterfaceId)> _
Public Class CPatternGap
    Inherits CPatternBase

    Public Overrides ReadOnly Property UniqueID() As String
        Get
            Return "ZennoDex.Gap"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Gap"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortName() As String
        Get
            Return "Gap"
        End Get
    End Property

    Public Overrides ReadOnly Property PatternCodes() As String()
        Get
            Return New String() {"GAPUP", "GAPDN"}
        End Get
    End Property

    Public Overrides Function Analyze(ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase) As TypePatternResult()
        Dim colResults As New List(Of TypePatternResult)
        Dim tResult As TypePatternResult

        For nRec As Integer = 1 To oDP.NumRec - 1
            If oDP.Low(nRec) > oDP.High(nRec - 1) OrElse oDP.High(nRec) < oDP.Low(nRec - 1) Then
                tResult = New TypePatternResult
                tResult.sPatternID = UniqueID
                tResult.nDirection = If(oDP.Low(nRec) > oDP.High(nRec - 1), enuSignalSign.enuLong, enuSignalSign.enuShort)
                tResult.sPatternCode = If(tResult.nDirection = enuSignalSign.enuLong, "GAPUP", "GAPDN")
                tResult.nStartRec = nRec - 1
                tResult.nEndRec = nRec
                tResult.dStartDate = oDP.Date(nRec - 1)
                tResult.dEndDate = oDP.Date(nRec)
                colResults.Add(tResult)
            End If
        Next
        Return colResults.ToArray()
    End Function

End Class
