' Holds helpers shared by the pattern engine. CPatternStatistic stores a pattern's name with the
' last bar date and last analysis time. CPatternUtils maps pattern lengths to term flags and
' signal signs to test directions, and looks patterns up in the shared gcolPatterns list by
' UniqueID, ignoring case. CResultsComparer sorts pattern results chronologically for display or
' processing.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia
Imports ObroVia.CPatternBase
Imports ObroVia.modOTError

Friend Class CPatternStatistic
    Dim mdLastBarDate As DateTime
    Dim mdLastAnalyzed As DateTime
    Private msPatternName As String

    ''' <summary>
    ''' The name is fixed at construction, while both dates can be updated later through their
    ''' properties.
    ''' </summary>
    Public Sub New(ByVal sPatternName As String, _
                   ByVal dLastBarDate As DateTime, _
                   ByVal dLastAnalyzed As DateTime)
        msPatternName = sPatternName
        mdLastBarDate = dLastBarDate
        mdLastAnalyzed = dLastAnalyzed
    End Sub

    Public ReadOnly Property PatternName() As String
        Get
            Return msPatternName
        End Get
    End Property

    Public Property LastBarDate() As DateTime
        Get
            Return mdLastBarDate
        End Get
        Set(ByVal value As DateTime)
            mdLastBarDate = value
        End Set
    End Property


    Public Property LastAnalyzed() As DateTime
        Get
            Return mdLastAnalyzed
        End Get
        Set(ByVal value As DateTime)
            mdLastAnalyzed = value
        End Set
    End Property


End Class

Public Class CPatternUtils
    ''' <summary>
    ''' Buckets a pattern length into short (up to 16), medium (17 to 32) or long (33 and up), then
    ''' tests whether nTerm has that bit set. nTerm is treated as flags, so several terms can be
    ''' allowed at once. For example, a length of 20 is medium; with nTerm = Short Or Medium the
    ''' medium bit is present, so the result is True.
    ''' </summary>
    Friend Shared Function WithinTerm(ByVal nLength As Integer, ByVal nTerm As CPatternPlotManager.enuPatternTerm) As Boolean
        If nLength <= 16 Then
            Return (nTerm And CPatternPlotManager.enuPatternTerm.enuPatternTermShort) = CPatternPlotManager.enuPatternTerm.enuPatternTermShort
        ElseIf nLength >= 33 Then
            Return (nTerm And CPatternPlotManager.enuPatternTerm.enuPatternTermLong) = CPatternPlotManager.enuPatternTerm.enuPatternTermLong
        Else
            Return (nTerm And CPatternPlotManager.enuPatternTerm.enuPatternTermMedium) = CPatternPlotManager.enuPatternTerm.enuPatternTermMedium
        End If
    End Function

    ''' <summary>
    ''' Long maps to buy and short maps to sell. Any other sign, including a neutral one, yields
    ''' enuNAIrrelevant.
    ''' </summary>
    Friend Shared Function DetermineDirection(ByVal nPatternDirection As enuSignalSign) As enuPatternDirection
        Dim nDirection As enuPatternDirection
        If nPatternDirection = enuSignalSign.enuLong Then
            nDirection = enuPatternDirection.enuBuyTestAll
        ElseIf nPatternDirection = enuSignalSign.enuShort Then
            nDirection = enuPatternDirection.enuSellTestAll
        Else
            nDirection = enuPatternDirection.enuNAIrrelevant
        End If
        Return nDirection
    End Function

    ''' <summary>
    ''' Linear search over gcolPatterns by position, comparing case-insensitively, and the first
    ''' match wins.
    ''' </summary>
    Friend Shared Function PatternIndex(ByVal sPatternID As String) As Integer
        Dim nIdx As Integer
        Dim bMatch As Boolean
        Dim oPattern As CPatternBase

        For nIdx = 0 To gcolPatterns.Count - 1
            oPattern = CType(gcolPatterns.GetByIndex(nIdx), CPatternBase)
            bMatch = (StrComp(oPattern.UniqueID, sPatternID, CompareMethod.Text) = 0)
            If bMatch Then Exit For
        Next nIdx

        ' bMatch is tested instead of nIdx because a loop that ends without a match leaves nIdx
        ' equal to Count. An empty collection also gives -1.
        If bMatch Then
            Return nIdx
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the literal text "Not found" rather than Nothing when no UniqueID matches, so
    ''' callers can display the result directly.
    ''' </summary>
    Public Shared Function PatternShortName(ByVal sPatternID As String) As String
        Dim oPattern As CPatternBase

        Dim sOTError As String = String.Empty
        Try
            For Each oPattern In gcolPatterns.Values
                If StrComp(oPattern.UniqueID, sPatternID, CompareMethod.Text) = 0 Then
                    Return oPattern.ShortName
                End If
            Next

            Return "Not found"

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as PatternShortName but returns the full name, with the same "Not found"
    ''' fallback.
    ''' </summary>
    Public Shared Function PatternName(ByVal sPatternID As String) As String
        Dim oPattern As CPatternBase

        Dim sOTError As String = String.Empty
        Try
            For Each oPattern In gcolPatterns.Values
                If StrComp(oPattern.UniqueID, sPatternID, CompareMethod.Text) = 0 Then
                    Return oPattern.Name
                End If
            Next

            Return "Not found"

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function
End Class

Friend Class CResultsComparer
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Orders results by end date, then strength, then start date. For example, two results ending
    ''' on the same day are ordered by strength, weaker first.
    ''' </summary>
    Public Function Compare(ByVal oX As Object, ByVal oY As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim nResult As Integer
        Dim oResoultX As CPatternBase.TypePatternResult
        Dim oResoultY As CPatternBase.TypePatternResult

        If TypeOf (oX) Is CPatternBase.TypePatternResult AndAlso _
        TypeOf (oY) Is CPatternBase.TypePatternResult Then

            oResoultX = CType(oX, CPatternBase.TypePatternResult)
            oResoultY = CType(oY, CPatternBase.TypePatternResult)


            ' Date.Compare returns a negative value when the first date is earlier, so earlier end
            ' dates sort first.
            nResult = Date.Compare(oResoultX.dEndDate, oResoultY.dEndDate)
            If nResult <> 0 Then Return nResult

            nResult = oResoultX.nStrength.CompareTo(oResoultY.nStrength)
            If nResult <> 0 Then Return nResult

            nResult = Date.Compare(oResoultX.dStartDate, oResoultY.dStartDate)
            Return nResult

        Else
            'one or both items have invalid data types; not applicable, so they are sorted equally
            Return nResult
        End If
    End Function
End Class
