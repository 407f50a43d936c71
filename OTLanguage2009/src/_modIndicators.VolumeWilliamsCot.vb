' Exposes volatility, volume, Williams, moving-extreme and futures-only seasonality and COT
' indicators as scripting-language functions, each returning one Single per bar. Most indicators
' come as a pair. The overload without price arrays reads the loaded symbol's series from
' SymbolData and forwards them to an overload that takes explicit arrays. That overload calls the
' shared moIndicators engine and cleans the output with CIndicatorLib.CleanData; if the engine
' fails, it calls _SetVBAFailure and returns a zero-filled array as long as the input. The futures
' functions instead query the module-level moSeasonality, moCOTIndex and moNetLongs objects, and
' every function logs only the exceptions that modOTError.FilterNativeException accepts.
Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTIndi2009
Imports Editor
Imports System.ComponentModel
Imports BradaTia

Partial Public Module _modIndicators

#Region "Module Variables"

    'instanced on _modMain.Reset

#End Region

    ''' <summary>
    ''' The array overload repeats these attributes with identical arguments, and "H,L,C" matches
    ''' the three series this overload reads from SymbolData, so keep both attribute sets and the
    ''' forwarded arrays in step when changing any of them.
    ''' </summary>
    <CProperty("VTY_RATIO", "OTIndi2009.CVolatilityRatio", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function VolatilityRatio(ByVal nPeriods As Int32) As Single()

        ' Passed to the exception filter, which runs before the stack unwinds, so native details
        ' gathered there can be appended to the log text below.
        Dim sNativeErr As String = String.Empty

        Try

            ' Delegates over every loaded bar; the zero array and failure flag come from the array
            ' overload, so this wrapper adds only its own logging.
            VolatilityRatio = VolatilityRatio(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            ' A False result from the filter leaves the exception uncaught, so it propagates to
            ' the caller; when it is caught and logged, the function falls through with its result
            ' never assigned and returns Nothing.
            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("VTY_RATIO", "OTIndi2009.CVolatilityRatio", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function VolatilityRatio(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty
        ' Assigned only through the engine call's last argument or by the ReDim in the failure
        ' branch, and both paths leave it sized to the input.
        Dim afRet() As Single

        Try

            ' The engine gets start index 0 and a count of afHigh.Length, so afLow and afClose
            ' must be at least that long; a Nothing afHigh throws here, before the engine runs.
            ' The Boolean result decides which branch runs.
            If moIndicators.indVolatilityRatio(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afRet) Then
                ' Cleaning runs only on a successful result; the failure branch below returns
                ' plain zeros without it.
                CIndicatorLib.CleanData(afRet)
            Else
                ' Flag first, then build a placeholder: with 250 bars, ReDim afRet(249) gives 250
                ' zeros, so per-bar indexing by the script still works while the flag marks the
                ' values as not computed.
                Call _SetVBAFailure(True)
                ReDim afRet(afHigh.Length - 1)
            End If
            VolatilityRatio = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            ' An exception thrown here after afRet was assigned but before VolatilityRatio was set
            ' still returns Nothing, because the function result is only set on the line before
            ' the Catch.
            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("VACC", "OTIndi2009.CVolAccumulation", "Indicator", , , "O,H,L,C,V", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function VolumeAccumulation(ByVal nPeriods As Int32) As Single()

        ' Same role as in the other wrappers: carries native details from the filter into the log.
        Dim sNativeErr As String = String.Empty

        Try

            ' Forwards all five price and volume series; the array overload sizes everything from
            ' afOpen.
            VolumeAccumulation = VolumeAccumulation(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("VACC", "OTIndi2009.CVolAccumulation", "Indicator", , , "O,H,L,C,V", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function VolumeAccumulation(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty
        ' Filled either by the engine's last argument or by the ReDim on failure.
        Dim afRet() As Single

        Try

            ' Always 0, so script callers cannot pick another accumulation mode through this
            ' function.
            Dim nVolAccumulateType As Int32 = 0

            ' Length comes from afOpen, so the high, low, close and volume arrays are assumed to
            ' be at least as long as the opens.
            If moIndicators.indVolAccumulation(0, afOpen.Length, afOpen, afHigh, afLow, afClose, afVolume, nPeriods, nVolAccumulateType, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                ' With 100 bars the failure path gives ReDim afRet(99), which is 100 zeros.
                Call _SetVBAFailure(True)
                ReDim afRet(afOpen.Length - 1)
            End If
            VolumeAccumulation = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    ''' <summary>
    ''' Only the volume series is used; the two periods are passed to the engine in the order given,
    ''' with no check of which is shorter.
    ''' </summary>
    <CProperty("VOSC", "OTIndi2009.CVolOsc", "Indicator", , , "V", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function VolumeOscillator(ByVal nPeriods1 As Int32, ByVal nPeriods2 As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Reads the symbol's volume array and delegates with both periods unchanged.
            VolumeOscillator = VolumeOscillator(SymbolData.ArrVolume(), nPeriods1, nPeriods2)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <CProperty("VOSC", "OTIndi2009.CVolOsc", "Indicator", , , "V", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function VolumeOscillator(ByVal afData() As Single, ByVal nPeriods1 As Int32, ByVal nPeriods2 As Int32) As Single()

        Dim sNativeErr As String = String.Empty
        Dim afRet() As Single

        Try

            ' Count and data both come from afData, so this call cannot mismatch lengths across
            ' series.
            If moIndicators.indVolOsc(0, afData.Length, afData, nPeriods1, nPeriods2, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                Call _SetVBAFailure(True)
                ' A placeholder of afData.Length zeros keeps the output aligned with the volume
                ' bars.
                ReDim afRet(afData.Length - 1)
            End If
            VolumeOscillator = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    ''' <summary>
    ''' Reads close and volume; the array overload takes its length from the closes.
    ''' </summary>
    <CProperty("VPTR", "OTIndi2009.CVolPriceTrend", "Indicator", , , "C,V", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function VolumePriceTrend(ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Delegates with close first and volume second, matching the array overload's
            ' parameter order.
            VolumePriceTrend = VolumePriceTrend(SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("VPTR", "OTIndi2009.CVolPriceTrend", "Indicator", , , "C,V", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function VolumePriceTrend(ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty
        Dim afRet() As Single

        Try

            ' afVolume is assumed at least as long as afClose, whose length sets the count.
            If moIndicators.indVolumePriceTrend(0, afClose.Length, afClose, afVolume, nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                Call _SetVBAFailure(True)
                ReDim afRet(afClose.Length - 1)
            End If
            VolumePriceTrend = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    ''' <summary>
    ''' Takes no period parameter; the result is computed bar by bar from high, low and close.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("WCLOSE", "OTIndi2009.CWeightedClose", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function WeightedClose() As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Delegates with no parameters besides the three series.
            WeightedClose = WeightedClose(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose())

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <CProperty("WCLOSE", "OTIndi2009.CWeightedClose", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function WeightedClose(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single) As Single()

        Dim sNativeErr As String = String.Empty
        Dim afRet() As Single

        Try

            ' No period is passed, only the start index, count and the three arrays.
            If moIndicators.indWeightedClose(0, afHigh.Length, afHigh, afLow, afClose, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                Call _SetVBAFailure(True)
                ' A failed call returns zeros with one slot per high bar.
                ReDim afRet(afHigh.Length - 1)
            End If
            WeightedClose = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    ''' <summary>
    ''' Registered under the code "ATR" while the function is named WildersVolatility, so scripts
    ''' and the property table know it by that code.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ATR", "OTIndi2009.CWildersVolatility", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function WildersVolatility(ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Forwards high, low and close with the caller's period.
            WildersVolatility = WildersVolatility(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("ATR", "OTIndi2009.CWildersVolatility", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function WildersVolatility(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty
        Dim afRet() As Single

        Try

            ' Same call shape as the other high-low-close indicators: start 0, afHigh.Length bars,
            ' three series, period, output.
            If moIndicators.indWildersVolatility(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                Call _SetVBAFailure(True)
                ' The zero array keeps its length equal to the number of high bars.
                ReDim afRet(afHigh.Length - 1)
            End If
            WildersVolatility = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    ''' <summary>
    ''' Registered as "WILR"; the array overload carries the same code.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("WILR", "OTIndi2009.CWILLR", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function WilliamsPercentR(ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Reads the symbol's high, low and close and delegates.
            WilliamsPercentR = WilliamsPercentR(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("WILR", "OTIndi2009.CWILLR", "Indicator", , , "H,L,C", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function WilliamsPercentR(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Int32) As Single()

        Dim sNativeErr As String = String.Empty
        Dim afRet() As Single

        Try

            ' Length comes from afHigh, the same as for the other high-low-close indicators in
            ' this module.
            If moIndicators.indWillR(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                Call _SetVBAFailure(True)
                ' Flags the failure and returns zeros sized to the highs.
                ReDim afRet(afHigh.Length - 1)
            End If
            WilliamsPercentR = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

#Region "Move Averages"

    'Maximum / Minimum
    <CProperty("MAX", , "Indicator", "250", , "H", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function Maximum(ByVal nDaysBack As Int32) As Single()

        ' Holds native details for the log if the filter accepts an exception.
        Dim sNativeErr As String = String.Empty

        Try

            ' Maximum runs over the highs and Minimum over the lows; the attribute's "250" is the
            ' only default given among these indicators.
            Maximum = Maximum(SymbolData.ArrHigh(), nDaysBack)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("MAX", , "Indicator", "250", , "H", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    Public Function Maximum(ByVal afData() As Single, ByVal nDaysBack As Int32) As Single()

        ' Carries native exception details into the log line below.
        Dim sNativeErr As String = String.Empty

        Try

            ' Unlike the Boolean-returning calls, indMovingMaximum returns the array itself and
            ' takes nDaysBack before the data, so Nothing is the only failure signal. Because the
            ' result goes straight into the function's return variable, an exception from
            ' CleanData that the filter accepts returns the uncleaned array.
            Maximum = moIndicators.indMovingMaximum(0, afData.Length, nDaysBack, afData)
            If Maximum Is Nothing Then
                ' Here the array is resized before the flag is set, the reverse of the other
                ' functions; the end state is the same: afData.Length zeros and the failure flag
                ' raised.
                ReDim Maximum(afData.Length - 1)
                Call _SetVBAFailure(True)
            Else
                CIndicatorLib.CleanData(Maximum)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <CProperty("MIN", , "Indicator", "250", , "L", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function Minimum(ByVal nDaysBack As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Reads the lows and delegates with the caller's window.
            Minimum = Minimum(SymbolData.ArrLow(), nDaysBack)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <CProperty("MIN", , "Indicator", "250", , "L", CProperty.enuLongsShorts.LONGS_ARE_BULLISH_SHORTS_ARE_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function Minimum(ByVal afData() As Single, ByVal nDaysBack As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Like Maximum, this returns the array directly; a Nothing result is the failure case.
            Minimum = moIndicators.indMovingMinimum(0, afData.Length, nDaysBack, afData)
            If Minimum Is Nothing Then
                Call _SetVBAFailure(True)
                ' For 60 input bars this yields 60 zeros.
                ReDim Minimum(afData.Length - 1)
            Else
                CIndicatorLib.CleanData(Minimum)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    ''' <summary>
    ''' Uses PRICE_ABOVE_BULLISH_BELOW_BEARISH instead of the long/short rule the other indicators
    ''' here declare, and reads closes.
    ''' </summary>
    <CProperty("AVG", "OTIndi2009.CSimpleMovAvg", "Indicator", , , "C", CProperty.enuLongsShorts.PRICE_ABOVE_BULLISH_BELOW_BEARISH)> _
    <COTLanguageFunctions()> _
    Public Function Average(ByVal nDaysBack As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Forwards the closes with the caller's window.
            Average = Average(SymbolData.ArrClose(), nDaysBack)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("AVG", "OTIndi2009.CSimpleMovAvg", "Indicator", , , "C", CProperty.enuLongsShorts.PRICE_ABOVE_BULLISH_BELOW_BEARISH)> _
    Public Function Average(ByVal afData() As Single, ByVal nDaysBack As Int32) As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' Delegates with no failure check or cleaning here, so any zero-fill, failure flag or
            ' cleaning is done inside MovingAverageSimple.
            Average = MovingAverageSimple(afData, nDaysBack)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

#End Region

    ''' <summary>
    ''' This attribute gives only a code and a class name, with no category or input-series string.
    ''' </summary>
    <CProperty("SEAFUT", "OTIndi2009.CSeasonalityIndicator")> _
    <COTLanguageFunctions()> _
    Public Function SeasonalityFutures() As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' afData and abRevised only fill GetEntryFilterData's argument list; nothing here
            ' reads them afterwards.
            Dim afRet(), afData() As Single, abRevised As Boolean

            ' Only continuous futures produce data; every other symbol type gets the failure flag
            ' and zeros, sized from ArrHigh because no input array is passed.
            If SymbolData.SymbolType = enuSymbolType.FuturesContinuous Then

                ' moSeasonality is a module field rather than a local, so any state it keeps
                ' persists from one call to the next; it receives the whole SymbolData and the
                ' engine.
                If moSeasonality.GetEntryFilterData(SymbolData, moIndicators, afRet, afData, abRevised) Then
                    CIndicatorLib.CleanData(afRet)
                Else
                    Call _SetVBAFailure(True)
                    ' Same placeholder as the non-futures branch: one zero per high bar.
                    ReDim afRet(SymbolData.ArrHigh().Length - 1)
                End If

            Else
                Call _SetVBAFailure(True)
                ReDim afRet(SymbolData.ArrHigh().Length - 1)
            End If
            SeasonalityFutures = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("COT_INDEX", "OTIndi2009.CCOTIndex")> _
    Public Function COTIndex(ByVal nPeriods As Int32) As Single()

        ' Receives native exception details for the log line.
        Dim sNativeErr As String = String.Empty

        Try

            ' As in SeasonalityFutures, afData and abRevised are only there for the call's
            ' signature.
            Dim afRet(), afData() As Single, abRevised As Boolean

            ' Written before the symbol-type check, so the shared moCOTIndex keeps this period
            ' even when no data is produced. For example, COTIndex(26) leaves ParameterValue(0) at
            ' 26 for any later use of the object.
            moCOTIndex.ParameterValue(0) = nPeriods

            If SymbolData.SymbolType = enuSymbolType.FuturesContinuous Then

                ' Runs with whatever period the line above has just set on the object.
                If moCOTIndex.GetEntryFilterData(SymbolData, moIndicators, afRet, afData, abRevised) Then
                    CIndicatorLib.CleanData(afRet)
                Else
                    Call _SetVBAFailure(True)
                    ReDim afRet(SymbolData.ArrHigh().Length - 1)
                End If

            Else
                Call _SetVBAFailure(True)
                ' Non-futures symbols get zeros and the failure flag, even though the period has
                ' already been stored.
                ReDim afRet(SymbolData.ArrHigh().Length - 1)
            End If
            COTIndex = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            ' vbNewLine is the same CR LF pair as vbCrLf, so this log text has the same layout as
            ' the others.
            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErr, False)

        End Try

    End Function

    <COTLanguageFunctions()> _
    <CProperty("COT_NET", "OTIndi2009.CCOTNetLongs")> _
    Public Function COTNetLongs() As Single()

        Dim sNativeErr As String = String.Empty

        Try

            ' These locals exist only for GetEntryFilterData's argument list.
            Dim afRet(), afData() As Single, abRevised As Boolean

            ' The same continuous-futures gate as the other two data-object functions.
            If SymbolData.SymbolType = enuSymbolType.FuturesContinuous Then

                ' No parameter is set on moNetLongs before this call, so it runs with whatever
                ' settings the object already holds.
                If moNetLongs.GetEntryFilterData(SymbolData, moIndicators, afRet, afData, abRevised) Then
                    CIndicatorLib.CleanData(afRet)
                Else
                    Call _SetVBAFailure(True)
                    ReDim afRet(SymbolData.ArrHigh().Length - 1)
                End If

            Else
                Call _SetVBAFailure(True)
                ' Sized from ArrHigh, as in the other futures-only functions.
                ReDim afRet(SymbolData.ArrHigh().Length - 1)
            End If
            COTNetLongs = afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeErr)

            modOTError.LogError(ex, [Err].Number, [Err].Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErr, False)

        End Try

    End Function

End Module
