Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports BradaTia
Imports ObroVia
Imports ObroVia.CPatternBase
Imports ObroVia.modOTError

''' <summary>
''' The pattern engine (goPatternMgr): loads the patterns of the pattern libraries with their
''' settings, finds them in a symbol's bars, rates each occurrence by the earlier ones of its
''' sub-pattern in the series, and keeps the results of each symbol for display and plotting.
''' </summary>
<ComClass(CPatternManagerClassId, CPatternManagerInterfaceId)> _
Public Class CPatternManager

    Private ReadOnly mcolSettings As New Dictionary(Of String, CPatternSettings)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolResults As New Dictionary(Of String, CPatternResult)(StringComparer.OrdinalIgnoreCase)

    Public Sub New()
        goPatternMgr = Me
    End Sub

    ''' <summary>
    ''' Loads every pattern class of the pattern libraries in the program's folder, each enabled
    ''' over all terms, and returns their number.
    ''' </summary>
    Public Function LoadPatterns() As Integer
        Dim sOTError As String = String.Empty
        Try
            gcolPatterns = New SortedList(StringComparer.OrdinalIgnoreCase)
            mcolSettings.Clear()
            For Each sLibrary As String In New String() {PATTERNS_NAMESPACE, PATTERNS3_NAMESPACE}
                For Each oType As Type In Reflection.Assembly.Load(sLibrary).GetTypes()
                    If oType.IsSubclassOf(GetType(CPatternBase)) AndAlso Not oType.IsAbstract Then
                        Dim oPattern As CPatternBase = CType(Activator.CreateInstance(oType), CPatternBase)
                        gcolPatterns.Add(oPattern.UniqueID, oPattern)
                        mcolSettings(oPattern.UniqueID) = DefaultSettings(oPattern, oType.FullName)
                    End If
                Next
            Next
            Return gcolPatterns.Count

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' The unique IDs of the loaded patterns, in order.
    ''' </summary>
    Public Function PatternIDs() As String()
        Return gcolPatterns.Keys.Cast(Of String)().ToArray()
    End Function

    Public Function Settings(ByVal sPatternID As String) As CPatternSettings
        Return mcolSettings(sPatternID)
    End Function

    Public Sub SetPatternEnabled(ByVal sPatternID As String, ByVal bEnabled As Boolean)
        mcolSettings(sPatternID).bEnabled = bEnabled
    End Sub

    Private Shared Function DefaultSettings(ByVal oPattern As CPatternBase, ByVal sProgID As String) As CPatternSettings
        Dim oSettings As New CPatternSettings
        oSettings.bEnabled = True
        oSettings.nPatternTerm = CPatternPlotManager.enuPatternTerm.enuPatternTermAll
        oSettings.bDisplayInFL = True
        oSettings.oPlotInfo = New CPlotTemplate With {.PlotArea = enuPCDChartZone.enuChartZonePricePlot, .Type = enuPlotType.Pattern, .Plottable = oPattern, .ProgID = sProgID}
        ' The thresholds of the powers weak to very strong: earlier hits, and their average profit in percent.
        oSettings.anMinHitsAuto = New Integer() {0, 1, 2, 3, 4}
        oSettings.afMinProfitAuto = New Single() {0, 0.5, 1, 2, 3}
        oSettings.anMinHits = CType(oSettings.anMinHitsAuto.Clone(), Integer())
        oSettings.afMinProfit = CType(oSettings.afMinProfitAuto.Clone(), Single())
        oSettings.colSubPatterns = New SortedList(Of String, CSubPatternSettings)(StringComparer.CurrentCultureIgnoreCase)
        For Each sCode As String In oPattern.PatternCodes
            oSettings.colSubPatterns(sCode) = New CSubPatternSettings(sCode)
        Next
        Return oSettings
    End Function

    Private Shared Function ResultKey(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
        Return sSymbol & "|" & CInt(nPeriodicity) & "|" & nCompression
    End Function

    ''' <summary>
    ''' Finds the enabled patterns in the series' bars and keeps the rated occurrences, sorted by
    ''' their end date, as the symbol's results; returns their number.
    ''' </summary>
    Public Function AnalyzeSymbol(ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, _
                                  ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
        Dim sOTError As String = String.Empty
        Try
            Dim colFound As New List(Of TypePatternResult)
            Dim colAnalyzed As New List(Of String)
            Dim atResults() As TypePatternResult
            Dim oResult As CPatternResult
            Dim sKey As String = ResultKey(oDP.Symbol, nPeriodicity, nCompression)

            For Each oPattern As CPatternBase In gcolPatterns.Values
                If mcolSettings(oPattern.UniqueID).bEnabled Then
                    colFound.AddRange(RatePattern(oPattern.Analyze(oDP, oIndicatorLib), oDP, mcolSettings(oPattern.UniqueID)))
                    colAnalyzed.Add(oPattern.Name)
                End If
            Next
            atResults = colFound.ToArray()
            Array.Sort(atResults, New CResultsComparer)

            oResult = New CPatternResult(If(mcolResults.ContainsKey(sKey), mcolResults(sKey).SymbolIndex, mcolResults.Count), oDP.Symbol, oDP.Country, oDP.Exchange, _
                                         oDP.SymbolType, nPeriodicity, nCompression, atResults, gcolPatterns.Count)
            For Each sName As String In colAnalyzed
                oResult.SaveAnalysisStats(sName, If(oDP.NumRec > 0, oDP.Date(oDP.NumRec - 1), Date.MinValue), Now)
            Next
            mcolResults(sKey) = oResult
            Return atResults.Length

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' Keeps the occurrences of enabled sub-patterns within the pattern's term and of at least weak
    ''' strength. An occurrence's earlier ones count when their outcome (the close as many bars after
    ''' their end as they are long) is known by its end: a hit when that moved their way.
    ''' </summary>
    Private Shared Function RatePattern(ByVal atFound() As TypePatternResult, ByVal oDP As CNSDPBase, ByVal oSettings As CPatternSettings) As List(Of TypePatternResult)
        Dim colRated As New List(Of TypePatternResult)
        Dim afClose() As Single = oDP.ArrClose()

        For nIndex As Integer = 0 To atFound.Length - 1
            Dim tResult As TypePatternResult = atFound(nIndex)
            Dim nKnown As Integer = 0
            Dim fSum As Single = 0

            If oSettings.colSubPatterns.ContainsKey(tResult.sPatternCode) AndAlso Not oSettings.colSubPatterns(tResult.sPatternCode).bEnabled Then Continue For
            If Not CPatternUtils.WithinTerm(tResult.nEndRec - tResult.nStartRec + 1, oSettings.nPatternTerm) Then Continue For

            For nEarlier As Integer = 0 To nIndex - 1
                Dim tEarlier As TypePatternResult = atFound(nEarlier)
                Dim nOutcomeRec As Integer = tEarlier.nEndRec + (tEarlier.nEndRec - tEarlier.nStartRec + 1)
                If tEarlier.sPatternCode = tResult.sPatternCode AndAlso nOutcomeRec <= tResult.nEndRec AndAlso afClose(tEarlier.nEndRec) <> 0 Then
                    Dim fProfit As Single = (afClose(nOutcomeRec) - afClose(tEarlier.nEndRec)) / afClose(tEarlier.nEndRec) * 100 * tEarlier.nDirection
                    nKnown += 1
                    fSum += fProfit
                    If fProfit > 0 Then tResult.nHits += 1
                End If
            Next
            tResult.fProfit = If(nKnown > 0, fSum / nKnown, 0)
            tResult.nStrength = Strength(oSettings, tResult.nHits, tResult.fProfit)
            If tResult.nStrength <> enuPatternPower.enuPatternPowerOff Then colRated.Add(tResult)
        Next
        Return colRated
    End Function

    ''' <summary>
    ''' The highest power whose least hits and profit (the custom ones, else the automatic ones) are met.
    ''' </summary>
    Private Shared Function Strength(ByVal oSettings As CPatternSettings, ByVal nHits As Integer, ByVal fProfit As Single) As enuPatternPower
        Dim anMinHits() As Integer = If(oSettings.bCustomStrength, oSettings.anMinHits, oSettings.anMinHitsAuto)
        Dim afMinProfit() As Single = If(oSettings.bCustomStrength, oSettings.afMinProfit, oSettings.afMinProfitAuto)

        For nPower As Integer = enuPatternPower.enuVeryStrongPattern To enuPatternPower.enuPatternWeak Step -1
            If nHits >= anMinHits(nPower - 1) AndAlso fProfit >= afMinProfit(nPower - 1) Then Return CType(nPower, enuPatternPower)
        Next
        Return enuPatternPower.enuPatternPowerOff
    End Function

    Friend Function Results(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPatternResult
        Dim oResult As CPatternResult = Nothing
        mcolResults.TryGetValue(ResultKey(sSymbol, nPeriodicity, nCompression), oResult)
        Return oResult
    End Function

    ''' <summary>
    ''' One line for each of the symbol's patterns: name, sub-pattern, first and last bar's dates,
    ''' side and strength.
    ''' </summary>
    Public Function Describe(ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String()
        Dim oResult As CPatternResult = Results(sSymbol, nPeriodicity, nCompression)
        Dim colLines As New List(Of String)

        If oResult Is Nothing Then Return colLines.ToArray()
        For Each tResult As TypePatternResult In oResult.Results
            colLines.Add(String.Join("  ", CPatternUtils.PatternShortName(tResult.sPatternID), tResult.sPatternCode, Format(tResult.dStartDate, "d"), _
                Format(tResult.dEndDate, "d"), If(CPatternUtils.DetermineDirection(tResult.nDirection) = enuPatternDirection.enuBuyTestAll, TL("Buy"), TL("Sell")), _
                TL("Strength %1", CInt(tResult.nStrength))))
        Next
        Return colLines.ToArray()
    End Function

    ''' <summary>
    ''' Draws the series' patterns (found first when the series has not been analysed).
    ''' </summary>
    Public Sub PlotPatterns(ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
        If Results(oDP.Symbol, oDP.Periodicity, oDP.Compression) Is Nothing Then AnalyzeSymbol(Nothing, oDP, oIndicatorLib, oDP.Periodicity, oDP.Compression)
        CPatternPlotManager.PlotResults(oDP, Results(oDP.Symbol, oDP.Periodicity, oDP.Compression).Results, oPlot)
    End Sub

End Class
