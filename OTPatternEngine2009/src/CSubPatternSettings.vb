Option Strict On
Option Explicit On

''' <summary>
''' Whether one sub-pattern (a code of CPatternBase.PatternCodes) is looked for.
''' </summary>
Public Class CSubPatternSettings
    Implements System.IComparable
    Implements System.ICloneable

    Public PatternCode As String
    Public bEnabled As Boolean = True

    Public Sub New(ByVal sPatternCode As String)
        PatternCode = sPatternCode
    End Sub

    ''' <summary>
    ''' Orders by pattern code, ignoring case in the current culture, and then puts disabled before
    ''' enabled, because Boolean.CompareTo ranks False first. Anything that is not a
    ''' CSubPatternSettings, Nothing included, ranks below this one.
    ''' </summary>
    Public Function CompareTo(ByVal oObject As Object) As Integer Implements System.IComparable.CompareTo
        Dim oOther As CSubPatternSettings = TryCast(oObject, CSubPatternSettings)
        If oOther Is Nothing Then Return 1
        Dim nTemp As Integer = String.Compare(PatternCode, oOther.PatternCode, StringComparison.CurrentCultureIgnoreCase)
        If nTemp <> 0 Then Return nTemp
        Return bEnabled.CompareTo(oOther.bEnabled)
    End Function

    ''' <summary>
    ''' A shallow copy. With only a string and a Boolean as fields, changing the copy's bEnabled
    ''' leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
