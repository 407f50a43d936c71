' Exposes scripting-language functions, tagged with COTLanguageFunctions and CProperty, that each
' return one Single per bar of SymbolData. Plugin wrappers look up a ProgID by display name in
' CLanguageLib.mcolIndicators and create the indicator through gdelCreatePlottable. They assign
' its parameters by position, call GetEntryFilterData, and return the long or short series after
' CIndicatorLib.CleanData. When the name is not registered or the indicator reports failure,
' _SetVBAFailure(True) is called and a zero-filled array of NumRec length is returned, so the
' result stays aligned to the bars. The time functions build flag arrays directly from bar
' timestamps: -1 where the condition holds and 0 elsewhere.
Option Strict Off
Option Explicit On

Imports OTMarket2006.modMarket
Imports System.Math
Imports OTGuiSkin2006.modCommon
Imports C1.Win.C1Chart
Imports ObroVia.modINI
Imports ObroVia.modTA

Imports ObroVia
Imports OTFilterUI2009.COTFilterHelper
Imports OTGUISkin2009.FilterItemComboEdit
Imports OTGUISkin2009.FilterItemSideEdit
Imports OTEditor2009.enuOTSeriesType
Imports OTIndi2009
Imports BradaTia
Imports OTWorkspace2009.enuFunctionGroup
Imports ObroVia.modINI.enuIniSection
Imports OTEditor2009.COTEditorBridge
Imports Microsoft.VisualBasic
Imports Editor
Imports System.Runtime.InteropServices

Imports OTSeasonalityModule2009
Imports OTHurstCycleTrader2009
Imports OTTurtle2009
Imports OTARMSupport2009
Imports OTWaveTrader2009


Partial Public Module _modIndicators
#Region "Plugin Functions"

    ''' <summary>
    ''' Requests the short series (bLong False) of the turtle indicator registered under this
    ''' display name. The integer arguments widen to Single so that all four fit the positional
    ''' parameter array.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("TTShort", "OTTurtle2009.CShortTurtleInd", "Plugins", "", "Turtle Trade Short Indicator", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function ShortTurtleProfit(ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, ByVal fStopLevel As Single, ByVal nATRPeriods As Integer) As Single()
        ' FilterNativeException runs as the Catch filter, before the Catch body, and fills
        ' sNativeInfo so the native details reach LogError. Only exceptions for which the filter
        ' returns True are caught; any others propagate to the caller.
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Turtle Trade Short Indicator", False, New Single() {nEntryPeriods, nExitPeriods, fStopLevel, nATRPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' No return value is assigned on this path, so after logging the function returns
            ' Nothing rather than a bar-length array. The same holds for every wrapper below that
            ' uses this pattern.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Goes through PluginDataSeasonality instead of PluginData because the reference symbol is a
    ''' string, which the Single parameter array cannot carry.
    ''' </summary>
    <CProperty("SEAM", "OTSeasonalityModule2009.CMonthlyYield", "Plugins", "", "Monthly Seasonality Indicator", "", CProperty.enuLongsShorts.binIndicator), COTLanguageFunctions()> _
    Public Function SeasonalityMonthly(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginDataSeasonality("Seasonality Monthly", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same route as SeasonalityMonthly; only the registered display name differs.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SEAQ", "OTSeasonalityModule2009.CQuarterlyYield", "Plugins", "", "Quarterly Seasonality Indicator", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function SeasonalityQuarterly(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginDataSeasonality("Seasonality Quarterly", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same route as SeasonalityMonthly, using the "Seasonality" registration.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SEA", "OTSeasonalityModule2009.CMarketSeasonality", "Plugins", "", "Seasonality", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function Seasonality(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginDataSeasonality("Seasonality", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' All three arguments are numeric, so the generic PluginData path is enough here, taking the
    ''' long output.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SEACOR", "OTSeasonalityModule2009.CSeasonalCorrelation", "Plugins", "", "Seasonal Correlation", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function SeasonalityCorrelation(ByVal nPeriods As Integer, ByVal nYearStart As Integer, ByVal nYearEnd As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Seasonal Correlation", True, New Single() {nPeriods, nYearStart, nYearEnd})

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Resolves a seasonality indicator by name and fills three numeric parameters plus one string
    ''' parameter. It requests only the long output and falls back to a zero array of NumRec length
    ''' when the lookup or the computation fails.
    ''' </summary>
    Private Function PluginDataSeasonality(ByVal sIndicatorName As String, ByVal nYearStart As Integer, ByVal nYearEnd As Integer, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim oIndicator As CIndicatorBase
        Dim sProgID As String
        Dim afData() As Single
        ' Packs the numeric parameters by position. CInt(True) is -1 in VB and False is 0. Slot 3
        ' holds only a 0 placeholder because the real value is the string set afterwards.
        Dim afAll() As Single = {nYearStart, nYearEnd, CInt(bMarketRelative), 0}
        Dim bLong As Boolean = True
        Dim n As Integer
        Dim bHasExitPeriods As Boolean

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sProgID = CStr(CLanguageLib.mcolIndicators(sIndicatorName))

            oIndicator = gdelCreatePlottable(sProgID)
            ' Indexes afAll by parameter position, so the indicator must declare at most four
            ' parameters; a fifth would throw IndexOutOfRangeException.
            For n = 0 To oIndicator.NumParameters - 1
                oIndicator.ParameterValue(n) = afAll(n)
            Next
            ' Runs after the numeric loop, so the reference symbol string is what ends up in
            ' parameter 3, replacing the numeric placeholder.
            oIndicator.ParameterValueString(3) = sRefSymbol

            ' Passes Nothing for the short output; only the long series is read here.
            If oIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib(), afData, Nothing, bHasExitPeriods) Then
                ' CleanData works on the array in place before it is handed back as the function
                ' result.
                CIndicatorLib.CleanData(afData)
                PluginDataSeasonality = afData
                Exit Function
            End If
        End If

        ' Reached when the name is not registered or GetEntryFilterData returned False. The caller
        ' gets NumRec zeros and the failure flag is set.
        _SetVBAFailure(True)
        ReDim afData(0 To SymbolData.NumRec - 1)
        PluginDataSeasonality = afData

    End Function

    ''' <summary>
    ''' Shares its indicator with HurstShiftedMA_Lower. bLong True picks the long output, which
    ''' serves as the upper band here. The sixth parameter is fixed at -1 and is not exposed to
    ''' script callers.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("HSMA_Upper", "OTHurstCycleTrader2009.CShiftedMA", "Plugins", "", "", "", CProperty.enuLongsShorts.binLongs)> _
    Public Function HurstShiftedMA_Upper(ByVal nPeriods As Integer, ByVal fShift As Single, ByVal fOffset As Single, ByVal nInterpolationBars As Integer, ByVal nType As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Shifted Moving Average Envelope", True, New Single() {nPeriods, fShift, fOffset, nInterpolationBars, nType, -1})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' Same indicator and parameters as the upper band; bLong False returns the short output
    ''' instead.
    ''' </summary>
    <CProperty("HSMA_Lower", "OTHurstCycleTrader2009.CShiftedMA", "Plugins", "", "", "", CProperty.enuLongsShorts.binShorts), COTLanguageFunctions()> _
    Public Function HurstShiftedMA_Lower(ByVal nPeriods As Integer, ByVal fShift As Single, ByVal fOffset As Single, ByVal nInterpolationBars As Integer, ByVal nType As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Shifted Moving Average Envelope", False, New Single() {nPeriods, fShift, fOffset, nInterpolationBars, nType, -1})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Passing Nothing to the ParamArray leaves afParam as Nothing. The parameter loop in
    ''' IndicatorData only works while this indicator declares zero parameters.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MTI", "OTARMSupport2009.CMarketIndicator", "Plugins", "", "", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function MarketTimingIndicator() As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Market Timing Indicator", True, Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Paired with HigherLow_Short; the same five parameters feed one indicator, and bLong selects
    ''' the long series.
    ''' </summary>
    <CProperty("HLLH_Long", "OTARMSupport2009.CHigherLow", "Plugins", "", "", "", CProperty.enuLongsShorts.binLongs), COTLanguageFunctions()> _
    Public Function HigherLow_Long(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fAnchor As Single, ByVal nLookback As Integer, ByVal fMinimumHump As Single) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Higher Low Indicator", True, New Single() {fSensitivity, nATRPeriods, fAnchor, nLookback, fMinimumHump})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Identical inputs to HigherLow_Long, but it returns the short series.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("HLLH_Short", "OTARMSupport2009.CHigherLow", "Plugins", "", "", "", CProperty.enuLongsShorts.binShorts)> _
    Public Function HigherLow_Short(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fAnchor As Single, ByVal nLookback As Integer, ByVal fMinimumHump As Single) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Higher Low Indicator", False, New Single() {fSensitivity, nATRPeriods, fAnchor, nLookback, fMinimumHump})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Single-parameter indicator; returns the long output.
    ''' </summary>
    <CProperty("R2VRatio", "OTARMSupport2009.CR2VRatio", "Plugins", "", "", "", CProperty.enuLongsShorts.binIndicator), COTLanguageFunctions()> _
    Public Function R2V(ByVal nPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("R2V Ratio", True, New Single() {nPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Both WaveTrader last-high and last-low read the long output of their own indicator classes.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("WT_LH", "OTWaveTrader2009.CDevLastHigh", "Plugins", "", "", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function WT_LH(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal nCount As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("WaveTrader Last High", True, New Single() {fSensitivity, nATRPeriods, nCount})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors WT_LH against the "WaveTrader Last Low" registration.
    ''' </summary>
    <CProperty("WT_LL", "OTWaveTrader2009.CDevLastLow", "Plugins", "", "", "", CProperty.enuLongsShorts.binIndicator), COTLanguageFunctions()> _
    Public Function WT_LL(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal nCount As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("WaveTrader Last Low", True, New Single() {fSensitivity, nATRPeriods, nCount})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Two numeric parameters; returns the long output of the zigzag indicator.
    ''' </summary>
    <CProperty("WT_ZZ", "OTWaveTrader2009.CWTZigZag", "Plugins", "", "", "", CProperty.enuLongsShorts.binIndicator), COTLanguageFunctions()> _
        Public Function WT_ZZ(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("WaveTrader ZigZag", True, New Single() {fSensitivity, nATRPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Maps a display name to its ProgID and delegates to IndicatorData. The ParamArray lets
    ''' callers pass either an explicit Single array or Nothing.
    ''' </summary>
    Private Function PluginData(ByVal sIndicatorName As String, ByVal bLong As Boolean, ByVal ParamArray afParam() As Single) As Single()
        Dim sProgID As String

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sProgID = CStr(CLanguageLib.mcolIndicators(sIndicatorName))
            Return IndicatorData(sProgID, bLong, afParam)
        Else
            _SetVBAFailure(True)
            ' ReDim on the function name sets the return value directly to NumRec zeros, which
            ' matches the failure shape used by IndicatorData.
            ReDim PluginData(0 To SymbolData.NumRec - 1)
        End If

    End Function

    ''' <summary>
    ''' Creates the plottable and copies afParam into its parameters by index. afParam must have at
    ''' least NumParameters elements. It returns either the long or the short series from one
    ''' GetEntryFilterData call.
    ''' </summary>
    Private Function IndicatorData(ByVal sProgID As String, ByVal bLong As Boolean, ByVal ParamArray afParam() As Single) As Single()
        Dim anLData() As Single
        Dim anSData() As Single
        Dim bHasExitPeriods As Boolean
        Dim oIndicator As CIndicatorBase
        Dim n As Integer

        oIndicator = gdelCreatePlottable(sProgID)

        For n = 0 To oIndicator.NumParameters - 1
            oIndicator.ParameterValue(n) = afParam(n)
        Next

        ' Both output arrays are requested, so one computation serves either side, and bLong only
        ' chooses which one to clean and return.
        If oIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib(), anLData, anSData, bHasExitPeriods) Then
            If bLong Then
                CIndicatorLib.CleanData(anLData)
                IndicatorData = anLData
            Else
                CIndicatorLib.CleanData(anSData)
                IndicatorData = anSData
            End If

        Else
            ' When the indicator reports failure, a zero array sized to the current bars is
            ' returned instead of the uncomputed outputs.
            _SetVBAFailure(True)
            ReDim anLData(0 To SymbolData.NumRec - 1)
            IndicatorData = anLData
        End If

    End Function


    ''' <summary>
    ''' Entry point for SDK callers that pass typed ParameterInfo values rather than Singles, which
    ''' lets string and enum parameters reach the indicator. It carries no COTLanguageFunctions
    ''' attribute. atParam must supply at least NumParameters entries, in indicator order.
    ''' </summary>
    Public Function SDKData(ByVal sIndicatorName As String, ByVal bLong As Boolean, ByVal atParam() As ParameterInfo) As Single()
        Dim anLData() As Single
        Dim anSData() As Single
        Dim oIndicator As CIndicatorBase
        Dim sProgID As String

        Dim bHasExitPeriods As Boolean
        Dim n As Integer
        Dim sNativeInfo As String = String.Empty

        Try
            If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
                sProgID = CStr(CLanguageLib.mcolIndicators(sIndicatorName))

                oIndicator = gdelCreatePlottable(sProgID)
                For n = 0 To oIndicator.NumParameters - 1
                    ' Each parameter type decides which field of ParameterInfo is read: sValue for
                    ' string and enum parameters, and nValue for all others.
                    If oIndicator.ParameterType(n) = enuParamType.liString Then
                        oIndicator.ParameterValueString(n) = atParam(n).sValue
                    ElseIf oIndicator.ParameterType(n) = enuParamType.liEnum Then
                        oIndicator.ParameterValueEnum(n) = atParam(n).sValue
                    Else
                        oIndicator.ParameterValue(n) = atParam(n).nValue
                    End If
                Next

                If oIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib(), anLData, anSData, bHasExitPeriods) Then
                    If bLong Then
                        CIndicatorLib.CleanData(anLData)
                        SDKData = anLData
                    Else
                        CIndicatorLib.CleanData(anSData)
                        SDKData = anSData
                    End If
                    ' Skips the zero-array fallback below once a computed series has been
                    ' assigned.
                    Exit Function
                End If
            End If

            ' Covers both an unregistered name and a False result from GetEntryFilterData.
            _SetVBAFailure(True)
            ReDim anLData(0 To SymbolData.NumRec - 1)
            SDKData = anLData

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

#End Region

#Region "Native Functions"
    ''' <summary>
    ''' Flags bars whose time of day is at or after nHour:nMinutes. With the default 9, 30, a 09:30
    ''' bar gets -1 and a 09:29 bar stays 0. The date part of each bar is ignored.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("AfterTime", "", "Time", "9, 30", "", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function AfterTime(ByVal nHour As Integer, ByVal nMinutes As Integer) As Single()

        Dim adtDates() As Date
        Dim defAfterTimePeriod As TimeSpan
        Dim afData() As Single
        Dim n As Integer
        Dim sNativeInfo As String = String.Empty

        Try
            ' TimeSpan normalizes its fields: (9, 90) becomes 10:30. An hour of 24 or more yields
            ' at least one day, which no TimeOfDay reaches, so then no bar is flagged.
            defAfterTimePeriod = New TimeSpan(nHour, nMinutes, 0)
            ' ReDim zero-fills the array, so bars that fail the test keep 0 without an explicit
            ' else branch.
            ReDim afData(0 To SymbolData.NumRec - 1)
            adtDates = SymbolData.ArrDate

            For n = 0 To SymbolData.NumRec - 1
                If adtDates(n).TimeOfDay >= defAfterTimePeriod Then afData(n) = -1
            Next n

            AfterTime = afData
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Uses a strict less-than test, so for the same inputs it flags exactly the bars that
    ''' AfterTime leaves at 0. With 9, 30, a 09:29 bar gets -1 and a 09:30 bar stays 0.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("BeforeTime", "", "Time", "9, 30", "", "", CProperty.enuLongsShorts.binIndicator)> _
       Public Function BeforeTime(ByVal nHour As Integer, ByVal nMinutes As Integer) As Single()
        Dim adtDates() As Date
        Dim defBeforeTimePeriod As TimeSpan
        Dim afData() As Single
        Dim n As Integer
        Dim sNativeInfo As String = String.Empty

        Try
            ' Same normalization as in AfterTime; with hours of 24 or more, every bar is flagged,
            ' since each TimeOfDay is under one day.
            defBeforeTimePeriod = New TimeSpan(nHour, nMinutes, 0)
            ReDim afData(0 To SymbolData.NumRec - 1)
            adtDates = SymbolData.ArrDate

            For n = 0 To SymbolData.NumRec - 1
                If adtDates(n).TimeOfDay < defBeforeTimePeriod Then
                    afData(n) = -1
                End If
            Next
            BeforeTime = afData

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Flags bars whose time of day is at least the given offset past the time that MakeTradeDate
    ''' returns for that bar. The session time is looked up again for each bar, so it may vary from
    ''' date to date.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("AfterSessionOpen", "", "Time", "0, 30", "", "", CProperty.enuLongsShorts.binIndicator)> _
    Public Function AfterSessionOpen(ByVal nHourAfter As Integer, ByVal nMinutesAfter As Integer) As Single()

        Dim defAfterTimePeriod As TimeSpan
        Dim adtDates() As DateTime
        Dim afData() As Single
        Dim dtSession As INSTradePeriodPC
        Dim dtSessionStartTime As Date
        Dim defSessionStartTime As TimeSpan
        Dim defTimeDifference As TimeSpan
        Dim n As Integer
        Dim sNativeInfo As String = String.Empty

        Try
            ' CType throws if SymbolData is not a CNSDPBase. The trade period is fetched once for
            ' daily periodicity 1 and reused for every bar.
            dtSession = CType(SymbolData, CNSDPBase).TradePeriod(enuPeriodicity.pdDay, 1)
            defAfterTimePeriod = New TimeSpan(nHourAfter, nMinutesAfter, 0)
            ReDim afData(0 To SymbolData.NumRec - 1)
            adtDates = SymbolData.ArrDate

            For n = 0 To SymbolData.NumRec - 1
                ' Only the hour and minute of the returned Date are used on the next line, so its
                ' seconds and date part do not affect the comparison.
                dtSessionStartTime = dtSession.MakeTradeDate(adtDates(n))
                defSessionStartTime = New TimeSpan(dtSessionStartTime.Hour, dtSessionStartTime.Minute, 0)
                defTimeDifference = adtDates(n).TimeOfDay
                ' Equivalent to bar time >= session time + offset. If MakeTradeDate returns 09:30
                ' and the offset is 0:30, a 10:00 bar gives 09:30 >= 09:30 and is flagged, while a
                ' 09:59 bar is not. Early bars can subtract to a negative span, which stays below
                ' any session time of zero or more, so they remain 0.
                If defTimeDifference.Subtract(defAfterTimePeriod) >= defSessionStartTime Then
                    afData(n) = -1
                End If
            Next

            ' The result has NumRec entries, -1 or 0, aligned to SymbolData.ArrDate.
            AfterSessionOpen = afData
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
#End Region
End Module
