' Holds one pattern's plotting and strength settings and the settings of its sub-patterns.
' CompareTo gives a full ordering over the settings. Clone builds a working copy in which each
' sub-pattern is cloned separately. Pattern reads the pattern object back out of the plot
' template. CompareTo and Clone both rely on colSubPatterns being keyed by each sub-pattern's
' PatternCode, so any code that fills the list must keep that key.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports BradaTia
Imports ObroVia
Imports ObroVia.modOTError

Public Class CPatternSettings
    Implements System.IComparable
    Implements System.ICloneable

    ''' <summary>
    ''' Compared first in CompareTo, so enabled state outranks every other setting when sorting;
    ''' False sorts before True.
    ''' </summary>
    Friend bEnabled As Boolean
    Friend nPatternTerm As CPatternPlotManager.enuPatternTerm
    Friend bDisplayInFL As Boolean

    Friend bCPRM3 As Boolean

    Friend oPlotInfo As CPlotTemplate

    Friend bCustomStrength As Boolean
    ''' <summary>
    ''' Read by CompareTo at index (power value - 1) for each power from enuPatternWeak to
    ''' enuVeryStrongPattern, so the array must hold at least that many entries whenever
    ''' bCustomStrength is set.
    ''' </summary>
    Friend anMinHits() As Integer
    Friend anMinHitsAuto() As Integer

    Friend afMinProfit() As Single
    Friend afMinProfitAuto() As Single

    Friend colStrength As SortedList

    Public colSubPatterns As SortedList(Of String, CSubPatternSettings)

    ''' <summary>
    ''' Compares field by field, and the first difference decides the result. The order is enabled
    ''' state, term, FL display, four plot-template members, then custom strength. The per-power
    ''' thresholds count only when both sides use custom strength, since a mismatch there already
    ''' returned. Sub-patterns come last.
    ''' </summary>
    Public Function CompareTo(ByVal oObject As Object) As Integer Implements System.IComparable.CompareTo
        Dim sOTError As String = String.Empty
        Try
            If oObject Is Nothing Then Return 1

            If TypeOf (oObject) IsNot CPatternSettings Then
                Throw New ArgumentException("Invalid object type (!=TypePatternPlotSettings).", oObject.ToString)
            Else
                Dim oSub As CSubPatternSettings
                Dim oPS As CPatternSettings
                Dim nPower As enuPatternPower
                Dim nTemp As Integer

                oPS = CType(oObject, CPatternSettings)

                nTemp = Me.bEnabled.CompareTo(oPS.bEnabled)
                If nTemp <> 0 Then Return nTemp

                nTemp = Me.nPatternTerm.CompareTo(oPS.nPatternTerm)
                If nTemp <> 0 Then Return nTemp

                nTemp = Me.bDisplayInFL.CompareTo(oPS.bDisplayInFL)
                If nTemp <> 0 Then Return nTemp

                nTemp = Me.oPlotInfo.PlotArea.CompareTo(oPS.oPlotInfo.PlotArea)
                If nTemp <> 0 Then Return nTemp

                nTemp = Me.oPlotInfo.Type.CompareTo(oPS.oPlotInfo.Type)
                If nTemp <> 0 Then Return nTemp

                nTemp = Me.oPlotInfo.Plottable.CompareTo(oPS.oPlotInfo.Plottable)
                If nTemp <> 0 Then Return nTemp

                nTemp = Me.oPlotInfo.ProgID.CompareTo(oPS.oPlotInfo.ProgID)
                If nTemp <> 0 Then Return nTemp


                nTemp = Me.bCustomStrength.CompareTo(oPS.bCustomStrength)
                If nTemp <> 0 Then Return nTemp

                ' The enum value minus one maps each power onto the zero-based arrays, with hits
                ' checked before profit at each power.
                If Me.bCustomStrength Then
                    For nPower = enuPatternPower.enuPatternWeak To enuPatternPower.enuVeryStrongPattern
                        nTemp = Me.anMinHits(nPower - 1).CompareTo(oPS.anMinHits(nPower - 1))
                        If nTemp <> 0 Then Return nTemp
                        nTemp = Me.afMinProfit(nPower - 1).CompareTo(oPS.afMinProfit(nPower - 1))
                        If nTemp <> 0 Then Return nTemp
                    Next nPower
                End If

                ' Equal counts plus every key of this list being found in the other means both
                ' lists hold the same set of codes. That is why a missing key can return 1 without
                ' also checking the other direction.
                Dim nSubCount As Integer = colSubPatterns.Count()
                nTemp = nSubCount.CompareTo(oPS.colSubPatterns.Count())
                If nTemp <> 0 Then Return nTemp

                For Each oSub In colSubPatterns.Values
                    If Not oPS.colSubPatterns.ContainsKey(oSub.PatternCode) Then Return 1
                    nTemp = oSub.CompareTo(oPS.colSubPatterns(oSub.PatternCode))
                    If nTemp <> 0 Then Return nTemp
                Next

                Return 0

            End If
        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' MemberwiseClone copies reference fields such as oPlotInfo, the threshold arrays and
    ''' colStrength by reference, so the copy shares them with the original. Only the sub-pattern
    ''' list is rebuilt.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim sOTError As String = String.Empty
        Try
            Dim oPS As CPatternSettings
            Dim oSub As CSubPatternSettings

            oPS = CType(Me.MemberwiseClone(), CPatternSettings)

            ' The new list is case-insensitive and keyed by PatternCode. If two sub-patterns have
            ' codes differing only in case, the later one overwrites the earlier.
            oPS.colSubPatterns = New Generic.SortedList(Of String, CSubPatternSettings)(System.StringComparer.CurrentCultureIgnoreCase)

            For Each oSub In Me.colSubPatterns.Values
                oPS.colSubPatterns(oSub.PatternCode) = CType(oSub.Clone, CSubPatternSettings)
            Next

            Return oPS

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    Public ReadOnly Property Pattern() As CPatternBase
        Get
            Dim sOTError As String = String.Empty

            Try
                ' With Option Strict, CType throws InvalidCastException when Plottable is not a
                ' CPatternBase.
                Return CType(oPlotInfo.Plottable, CPatternBase)

            Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
                LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                         "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
            End Try
        End Get
    End Property
End Class
