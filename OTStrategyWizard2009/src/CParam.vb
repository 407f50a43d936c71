Imports ObroVia

''' <summary>
''' One parameter of an experiment: its path in the strategy's settings (strategy, block..., setting),
''' its type, the range to search (fMin to fMax by fIncrement), the value being tried and the step it
''' is at. A fixed parameter has fMin = fMax and no increment.
''' </summary>
Public Class CParam

    Public asParam() As String = {""}
    Public nType As enuFieldType = enuFieldType.enuFieldTypeSingle
    Public fValue As Single
    Public fMin As Single
    Public fMax As Single
    Public fIncrement As Single
    Public nMultiplier As Integer

    ''' <summary>
    ''' The steps past fMin that stay within fMax: 10 to 50 by 5 gives 8 (nine values). A parameter
    ''' with no increment has none.
    ''' </summary>
    Public Function NumSteps() As Integer
        If fIncrement <= 0 OrElse fMax <= fMin Then Return 0
        Return CInt(Math.Floor((fMax - fMin) / fIncrement + 0.0001))
    End Function

    ''' <summary>
    ''' The whole path, e.g. "MyStrategy\RSI\Period".
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return String.Join("\", asParam)
        End Get
    End Property

    ''' <summary>
    ''' The path within the strategy, e.g. "RSI\Period".
    ''' </summary>
    Public ReadOnly Property ShortName() As String
        Get
            If asParam.Length < 2 Then Return FullName
            Return String.Join("\", asParam, 1, asParam.Length - 1)
        End Get
    End Property

End Class
