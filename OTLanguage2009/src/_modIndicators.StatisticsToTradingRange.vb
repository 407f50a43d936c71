Imports ObroVia

Partial Public Module _modIndicators
    '--------------------------------------------------------------------------------
    '       Function : CoVariance
    '    Description : Calculates the covariance of two data series.
    '      Arguments : nPeriods = the number of periods
    '                   afData1 = series 1
    '                   afData2 = series 2
    '  Outputs       : An array of Covariance points
    <Editor.CProperty("COV", "", "Indicator", "C, C, 50", "", "", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function CoVariance(ByVal afData1() As Single, ByVal afData2() As Single, ByVal nPeriods As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Receives the covariance series from indCoVariance; it is only read back after a
        ' successful call, so CleanData never sees an unfilled array.
        Dim afResult() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indCoVariance(0, afData1.Length, afData1, afData2, nPeriods, afResult) Then
                '
                ' Clean the results
                '
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Sets the script-level failure flag. Functions in this module only ever set it to
                ' True; nothing here clears it.
                _SetVBAFailure(True)
                ' Replaces the output with a zero-filled array the same length as the input, so
                ' the series still lines up bar for bar with afData. For example, 250 bars gives
                ' ReDim afResult(249), which is 250 zeros. With zero bars the bound is -1, which
                ' gives an empty array.
                ReDim afResult(afData1.Length - 1)
            End If
            ' Set return value
            CoVariance = afResult
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' The filter runs before the stack unwinds, so FilterNativeException can read the
            ' native exception pointers and fill STrace at the point of the fault. Only exceptions
            ' it accepts are logged here; others pass to the caller. When an exception is caught,
            ' no return value has been assigned, so the function returns Nothing rather than a
            ' zero-filled series.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Standard Deviation
    '    Description : Calculates the standard deviation
    '      Arguments : nPeriods = The number of periods to use in the
    '                              calculation.
    ' Outputs : Array of the Standard Deviation
    <Editor.COTLanguageFunctions(), Editor.CProperty("STD", "OTIndi2009.CStandardDev", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Long)> _
    Public Function StandardDeviation(ByVal nPeriods As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            '
            StandardDeviation = StandardDeviation(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Catches accepted native exceptions raised while reading SymbolData.ArrClose, as well
            ' as any that escape the array overload. A caught exception leaves the return value as
            ' Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function

    '--------------------------------------------------------------------------------
    '       Function : Standard Deviation
    '    Description : Calculates the standard deviation
    '      Arguments : nPeriods = The number of periods to use in the
    '                              calculation.
    ' Outputs : Array of the Standard Deviation
    <Editor.CProperty("STD", "OTIndi2009.CStandardDev", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function StandardDeviation(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Receives the standard deviation series from indStdDev; the count passed with it is
        ' afData.Length, the full series.
        Dim afResult() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indStdDev(0, afData.Length, afData, nPeriods, afResult) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Flags the failure for the script before substituting the zero series.
                _SetVBAFailure(True)
                ' The zero series keeps the length of afData, e.g. 100 closes give 100 zeros, so
                ' plotting and indexing still line up with the input bars.
                ReDim afResult(afData.Length - 1)
            End If

            ' Set return value
            StandardDeviation = afResult
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Reached only for exceptions FilterNativeException accepts. The logged text combines
            ' the managed stack with the native trace it collected.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function

    '--------------------------------------------------------------------------------
    '       Function : Standard Error Band Lower
    '    Description : Calculates the lower Standard error band
    '      Arguments : nLRPeriods = the number of periods
    '                   nSmoothingPeriods = the number of smooothing periods
    '                   nOffset = Offset in bars from the end
    '  Outputs       : An array of Standard Error Band points
    <Editor.CProperty("SEB_LOWER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Short), Editor.COTLanguageFunctions()> _
    Public Function StandardErrorBandLower(ByVal nLRPeriods As Integer, _
                                           ByVal nSmoothingPeriods As Integer, _
                                           ByVal nOffset As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            StandardErrorBandLower = StandardErrorBandLower(SymbolData.ArrClose, nLRPeriods, nSmoothingPeriods, nOffset)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' The wrapper always works on the close series of the current symbol data; any other
            ' series needs the array overload.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Standard Error Band Lower
    '    Description : Calculates the lower Standard error band
    '      Arguments : nLRPeriods = the number of periods
    '                   nSmoothingPeriods = the number of smooothing periods
    '                   nOffset = Offset in bars from the end
    '                   afData = Series of data
    '  Outputs       : An array of Standard Error Band points
    <Editor.COTLanguageFunctions(), Editor.CProperty("SEB_LOWER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Short)> _
    Public Function StandardErrorBandLower(ByVal afData() As Single, _
                                           ByVal nLRPeriods As Integer, _
                                           ByVal nSmoothingPeriods As Integer, _
                                           ByVal nOffset As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' indStandardErrorBands fills all three bands in one call, but this function returns only
        ' the lower one. Calling the lower, middle and upper functions separately repeats the
        ' whole calculation three times.
        Dim afLower() As Single
        ' Filled with the middle band, which this function discards.
        Dim afResult() As Single
        ' Filled with the upper band, which this function discards.
        Dim afUpper() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indStandardErrorBands( _
                                              0, _
                                              afData.Length, _
                                              afData, _
                                              nLRPeriods, _
                                              nSmoothingPeriods, _
                                              nOffset, _
                                              afLower, _
                                              afResult, _
                                              afUpper _
                                              ) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afLower)
            Else
                _SetVBAFailure(True)
                ' Only afLower is replaced on failure, because it is the only band returned; the
                ' zero series has afData's length.
                ReDim afLower(afData.Length - 1)
            End If
            ' Set return value
            StandardErrorBandLower = afLower
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Nothing has been assigned to the return value when this runs, so the caller receives
            ' Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Standard Error Band Middle
    '    Description : Calculates the middle Standard error band
    '      Arguments : nLRPeriods = the number of periods
    '                   nSmoothingPeriods = the number of smooothing periods
    '                   nOffset = Offset in bars from the end
    '  Outputs       : An array of Standard Error Band points
    <Editor.CProperty("SEB_MIDDLE", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function StandardErrorBandMid(ByVal nLRPeriods As Integer, _
                                           ByVal nSmoothingPeriods As Integer, _
                                           ByVal nOffset As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            StandardErrorBandMid = StandardErrorBandMid(SymbolData.ArrClose, nLRPeriods, nSmoothingPeriods, nOffset)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Same as the lower-band wrapper: the close series is always used, and nLRPeriods,
            ' nSmoothingPeriods and nOffset are passed through unchanged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Standard Error Band Middle
    '    Description : Calculates the middle Standard error band
    '      Arguments : nLRPeriods = the number of periods
    '                   nSmoothingPeriods = the number of smooothing periods
    '                   nOffset = Offset in bars from the end
    '                   afData = Series of data
    '  Outputs       : An array of Standard Error Band points
    <Editor.CProperty("SEB_MIDDLE", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function StandardErrorBandMid(ByVal afData() As Single, _
                                           ByVal nLRPeriods As Integer, _
                                           ByVal nSmoothingPeriods As Integer, _
                                           ByVal nOffset As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Filled with the lower band and discarded.
        Dim afLower() As Single
        ' Receives the middle band. It is the one array returned here, so it is the only one
        ' cleaned or replaced.
        Dim afResult() As Single
        ' Filled with the upper band and discarded.
        Dim afUpper() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indStandardErrorBands( _
                                              0, _
                                              afData.Length, _
                                              afData, _
                                              nLRPeriods, _
                                              nSmoothingPeriods, _
                                              nOffset, _
                                              afLower, _
                                              afResult, _
                                              afUpper _
                                              ) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' The failure flag is shared with every other indicator in this module, so a
                ' caller cannot tell from it which call failed.
                _SetVBAFailure(True)
                ' Zero-filled to afData's length so the middle band keeps its bar alignment even
                ' on failure.
                ReDim afResult(afData.Length - 1)
            End If
            ' Set return value
            StandardErrorBandMid = afResult
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Logging passes False as the last argument, the same as every other handler in this
            ' module.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Standard Error Band Upper
    '    Description : Calculates the upper Standard error band
    '      Arguments : nLRPeriods = the number of periods
    '                   nSmoothingPeriods = the number of smooothing periods
    '                   nOffset = Offset in bars from the end
    '  Outputs       : An array of Standard Error Band points
    <Editor.CProperty("SEB_UPPER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.None), Editor.COTLanguageFunctions()> _
    Public Function StandardErrorBandUpper(ByVal nLRPeriods As Integer, _
                                           ByVal nSmoothingPeriods As Integer, _
                                           ByVal nOffset As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            StandardErrorBandUpper = StandardErrorBandUpper(SymbolData.ArrClose, nLRPeriods, nSmoothingPeriods, nOffset)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' The upper band uses the same defaults and inputs as the lower and middle bands, so
            ' all three describe the same regression.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Standard Error Band Upper
    '    Description : Calculates the upper Standard error band
    '      Arguments : nLRPeriods = the number of periods
    '                   nSmoothingPeriods = the number of smooothing periods
    '                   nOffset = Offset in bars from the end
    '                   afData = Series of data
    '  Outputs       : An array of Standard Error Band points
    <Editor.COTLanguageFunctions(), Editor.CProperty("SEB_UPPER", "", "Indicator", "14, 14, 0", "", "C", Editor.CProperty.enuLongsShorts.None)> _
    Public Function StandardErrorBandUpper(ByVal afData() As Single, _
                                           ByVal nLRPeriods As Integer, _
                                           ByVal nSmoothingPeriods As Integer, _
                                           ByVal nOffset As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Filled with the lower band and discarded.
        Dim afLower() As Single
        ' Filled with the middle band and discarded.
        Dim afResult() As Single
        ' Receives the upper band; only this array is cleaned, replaced on failure and returned.
        Dim afUpper() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indStandardErrorBands( _
                                              0, _
                                              afData.Length, _
                                              afData, _
                                              nLRPeriods, _
                                              nSmoothingPeriods, _
                                              nOffset, _
                                              afLower, _
                                              afResult, _
                                              afUpper _
                                              ) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afUpper)
            Else
                _SetVBAFailure(True)
                ' On failure the upper band becomes zeros of afData's length; the other two bands
                ' are left untouched and go unused.
                ReDim afUpper(afData.Length - 1)
            End If
            ' Set return value
            StandardErrorBandUpper = afUpper
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' A caught native exception yields Nothing, not a zero series; scripts must handle
            ' both forms of failure.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Stochastics
    '    Description : Calculates the stochastics
    '                  %K = 100 * (C - Ln)/(Hn - Ln)
    '                  where Hn is the Highest High over the previous n periods
    '                        Ln is the Lowest Low over the previous n periods
    '                        n is the (usually 14)
    '                  %Kslow = the (Usually 3 period) sma of %K
    '                  %D = a 3 period ma of K slow
    '  Outputs     : Array of the %K value
    <Editor.CProperty("STO", "OTIndi2009.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function Stochastics(ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            Stochastics = Stochastics(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriodK, nPeriodKslow, nPeriodD)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Reads high, low and close from the current symbol data; the three arrays are passed
            ' in the order indStochastic expects.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Stochastics
    '    Description : Calculates the stochastics
    '                  %K = 100 * (C - Ln)/(Hn - Ln)
    '                  where Hn is the Highest High over the previous n periods
    '                        Ln is the Lowest Low over the previous n periods
    '                        n is the (usually 14)
    '                  %Kslow = the (Usually 3 period) sma of %K
    '                  %D = a 3 period ma of K slow
    '  Outputs     : Array of the %K value
    <Editor.COTLanguageFunctions(), Editor.CProperty("STO", "OTIndi2009.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Long)> _
    Public Function Stochastics(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Passed as the last output argument of indStochastic. This function discards it, while
        ' StochasticDPerc returns it.
        Dim afResult() As Single
        ' Passed as the second-to-last output argument, and this is the array this function
        ' returns. StochasticDPerc returns the other one, so keep both functions in step with
        ' indStochastic's argument order.
        Dim afPercentD() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indStochastic(0, _
                                          afHigh.Length, _
                                          afHigh, _
                                          afLow, _
                                          afClose, _
                                          nPeriodK, _
                                          nPeriodKslow, _
                                          nPeriodD, _
                                          afPercentD, _
                                          afResult) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afPercentD)
            Else
                ' afHigh.Length is the only count sent to indStochastic, so afLow and afClose are
                ' expected to be at least as long as afHigh.
                _SetVBAFailure(True)
                ' The zero series takes its length from afHigh, matching the count given to the
                ' library.
                ReDim afPercentD(afHigh.Length - 1)
            End If
            ' Set return value
            Stochastics = afPercentD
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Only exceptions accepted by FilterNativeException stop here; managed exceptions the
            ' filter rejects propagate to the script.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Stochastic %D
    '    Description : Calculates the stochastics
    '                  %K = 100 * (C - Ln)/(Hn - Ln)
    '                  where Hn is the Highest High over the previous n periods
    '                        Ln is the Lowest Low over the previous n periods
    '                        n is the (usually 14)
    '                  %Kslow = the (Usually 3 period) sma of %K
    '                  %D = a 3 period ma of K slow
    '  Outputs     : Array of the %D value
    <Editor.CProperty("STO_D", "OTIndi2009.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function StochasticDPerc(ByVal lPeriodK As Integer, ByVal lPeriodKslow As Integer, ByVal lPeriodD As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            StochasticDPerc = StochasticDPerc(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, lPeriodK, lPeriodKslow, lPeriodD)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' The parameters use the l prefix but are Integers passed straight through, exactly
            ' like Stochastics.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Stochastic %D
    '    Description : Calculates the stochastics
    '                  %K = 100 * (C - Ln)/(Hn - Ln)
    '                  where Hn is the Highest High over the previous n periods
    '                        Ln is the Lowest Low over the previous n periods
    '                        n is the (usually 14)
    '                  %Kslow = the (Usually 3 period) sma of %K
    '                  %D = a 3 period ma of K slow
    '  Outputs     : Array of the %D value
    <Editor.CProperty("STO_D", "OTIndi2009.CStochastics", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function StochasticDPerc(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal lPeriodK As Integer, ByVal lPeriodKslow As Integer, ByVal lPeriodD As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Receives the last output array of indStochastic, which is the one this function cleans
        ' and returns.
        Dim afResult() As Single
        ' Receives the second-to-last output array, which this function discards; Stochastics
        ' returns that one instead.
        Dim afPercentD() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indStochastic(0, _
                                          afHigh.Length, _
                                          afHigh, _
                                          afLow, _
                                          afClose, _
                                          lPeriodK, _
                                          lPeriodKslow, _
                                          lPeriodD, _
                                          afPercentD, _
                                          afResult) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' As in Stochastics, afLow and afClose must cover afHigh.Length bars, since that
                ' single count is used for all three inputs.
                _SetVBAFailure(True)
                ' Replaces only the returned array with zeros of afHigh's length.
                ReDim afResult(afHigh.Length - 1)
            End If

            ' Set return value
            StochasticDPerc = afResult
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' A caught exception here leaves the return value as Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Time Series Forecast
    '    Description : Calculates the time series forecast
    '      Arguments : nPeriods = The number of periods to use in the
    '                              calculation.
    ' Outputs : Array of the TSF
    <Editor.CProperty("TSF", "OTIndi2009.CTimeSeriesForecast", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function TimeSeriesForecast(ByVal nPeriods As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            TimeSeriesForecast = TimeSeriesForecast(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Always forecasts from the close series of the current symbol data.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function

    '--------------------------------------------------------------------------------
    '       Function : Time Series Forecast
    '    Description : Calculates the time series forecast
    '      Arguments : nPeriods = The number of periods to use in the
    '                              calculation.
    ' Outputs : Array of the TSF
    <Editor.CProperty("TSF", "OTIndi2009.CTimeSeriesForecast", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function TimeSeriesForecast(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Unlike every other call in this module, indTimeSeriesForecast gets Length - 1 as its
        ' second argument and takes nPeriods before the data. For 100 bars it receives 99. Keep
        ' that argument form and order when changing the call.
        Dim afResult() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indTimeSeriesForecast(0, afData.Length - 1, nPeriods, afData, afResult) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Failure is flagged the same way as the other indicators, although the call above
                ' passed a different count.
                _SetVBAFailure(True)
                ' The zero series still uses the full Length, e.g. 100 bars give 100 zeros, so its
                ' size does not follow the Length - 1 passed to the library.
                ReDim afResult(afData.Length - 1)
            End If
            ' Set return value
            TimeSeriesForecast = afResult
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' The native trace in STrace is filled only if FilterNativeException collected one
            ' while the filter ran.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : TradingBand (Price Envelopes) Lower
    '    Description : Calculate the TradingBand (Price Envelopes) indicator
    '      Arguments : nPeriods = the period
    '                   fPercent = The percentage
    <Editor.CProperty("TB_LOWER", "OTIndi2009.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Short), Editor.COTLanguageFunctions()> _
    Public Function TradingBandLower(ByVal nPeriods As Integer, _
    ByVal fPercent As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            TradingBandLower = TradingBandLower(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, fPercent)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Uses high and low only; close is not part of the envelope calculation here.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : TradingBand (Price Envelopes) Lower
    '    Description : Calculate the TradingBand (Price Envelopes) indicator
    '      Arguments : nPeriods = the period
    '                   fPercent = The percentage
    <Editor.CProperty("TB_LOWER", "OTIndi2009.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Short), Editor.COTLanguageFunctions()> _
    Public Function TradingBandLower(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, _
    ByVal fPercent As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Filled with the upper envelope and discarded, since indPriceEnvelopes always produces
        ' both sides.
        Dim afEnvelopeHigh() As Single
        ' Receives the lower envelope; it is the only array cleaned, replaced or returned here.
        ' fPercent is declared Integer, so only whole percentages reach the library.
        Dim afEnvelopeLow() As Single

        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indPriceEnvelopes(0, _
            afHigh.Length, _
            afHigh, _
            afLow, _
            nPeriods, _
            fPercent, _
            afEnvelopeHigh, _
            afEnvelopeLow) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afEnvelopeLow)
            Else
                ' afHigh.Length is the single count passed for both high and low, so afLow must be
                ' at least that long.
                _SetVBAFailure(True)
                ' Only the lower envelope is zero-filled on failure, with afHigh's length.
                ReDim afEnvelopeLow(afHigh.Length - 1)
            End If
            ' Set return value
            TradingBandLower = afEnvelopeLow
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' A caught native exception returns Nothing rather than the zero series.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : TradingBand (Price Envelopes) upper
    '    Description : Calculate the TradingBand (Price Envelopes) indicator
    '      Arguments : nPeriods = the period
    '                   fPercent = The percentage
    <Editor.CProperty("TB_UPPER", "OTIndi2009.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.None), Editor.COTLanguageFunctions()> _
    Public Function TradingBandUpper(ByVal nPeriods As Integer, _
    ByVal fPercent As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            TradingBandUpper = TradingBandUpper(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, fPercent)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Reads high and low from the current symbol data; nPeriods and fPercent pass through
            ' unchanged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : TradingBand (Price Envelopes) upper
    '    Description : Calculate the TradingBand (Price Envelopes) indicator
    '      Arguments : nPeriods = the period
    '                   fPercent = The percentage
    <Editor.COTLanguageFunctions(), Editor.CProperty("TB_UPPER", "OTIndi2009.CPriceEnvelopes", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.None)> _
    Public Function TradingBandUpper(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, _
    ByVal fPercent As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Receives the upper envelope; it is the only array cleaned, replaced or returned here.
        Dim afEnvelopeHigh() As Single
        ' Filled with the lower envelope and discarded. TradingBandLower returns it by repeating
        ' the same calculation.
        Dim afEnvelopeLow() As Single

        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indPriceEnvelopes(0, _
            afHigh.Length, _
            afHigh, _
            afLow, _
            nPeriods, _
            fPercent, _
            afEnvelopeHigh, _
            afEnvelopeLow) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afEnvelopeHigh)
            Else
                ' The shared failure flag stays set after this call; this module never resets it.
                _SetVBAFailure(True)
                ' On failure the upper envelope becomes zeros of afHigh's length, keeping it
                ' aligned with the input bars.
                ReDim afEnvelopeHigh(afHigh.Length - 1)
            End If
            ' Set return value
            TradingBandUpper = afEnvelopeHigh
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Exceptions the filter rejects are not logged here and reach the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '-------------------------------------------------------------------------------------
    '       Function : Trading Channel Index
    '    Description : Calculates the Trading Channel Index
    '                   TypicalPrice = (High + Low + Close) / 3
    '                   SMA = nPeriod1 Period Moving Average of TypicalPrice
    '                   MD =  [ ABS Sum( (TypicalPrice - SMA) /  nPeriod2 ]
    '                   TCI = (CP - SMA) / (0.015 * MD)
    '  Arguments : nPeriods1 = The period 1
    '               nPeriods2 = The perido 2
    '    Outputs : Array of the TCI
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRCI", "OTIndi2009.CTradingChannelIndex", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Long)> _
    Public Function TradingChannelIndex(ByVal nPeriods1 As Integer, _
                                          ByVal nPeriods2 As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            TradingChannelIndex = TradingChannelIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods1, nPeriods2)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Reads high, low and close from the current symbol data and passes both periods
            ' through unchanged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '-------------------------------------------------------------------------------------
    '       Function : Trading Channel Index
    '    Description : Calculates the Trading Channel Index
    '                   TypicalPrice = (High + Low + Close) / 3
    '                   SMA = nPeriod1 Period Moving Average of TypicalPrice
    '                   MD =  [ ABS Sum( (TypicalPrice - SMA) /  nPeriod2 ]
    '                   TCI = (CP - SMA) / (0.015 * MD)
    '  Arguments : nPeriods1 = The period 1
    '               nPeriods2 = The perido 2
    '    Outputs : Array of the TCI
    <Editor.CProperty("TRCI", "OTIndi2009.CTradingChannelIndex", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function TradingChannelIndex(ByVal afHigh() As Single, _
                                          ByVal afLow() As Single, ByVal afClose() As Single, _
                                          ByVal nPeriods1 As Integer, _
                                          ByVal nPeriods2 As Integer) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Receives the channel index series; it is read back only after a successful call.
        Dim afResult() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indTradingChannelIndex(0, afHigh.Length, afHigh, afLow, afClose, nPeriods1, nPeriods2, afResult) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' afHigh.Length is the only count sent, so afLow and afClose must cover at least
                ' that many bars.
                _SetVBAFailure(True)
                ' Zero-filled to afHigh's length; with an empty afHigh the bound is -1, which
                ' gives an empty array.
                ReDim afResult(afHigh.Length - 1)
            End If

            ' Set return value
            TradingChannelIndex = afResult
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Nothing is returned when this handler runs, because the return value was never
            ' assigned.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Trading Range
    '    Description : Calculate the Trading Range indicator
    '      Arguments : None, the high and low of the symbol data are used
    <Editor.CProperty("TRA", "OTIndi2009.CTradingRange", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
    Public Function TradingRange() As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        '
        '   Error handler
        '
        Try
            '
            ' Set return value
            TradingRange = TradingRange(SymbolData.ArrHigh, SymbolData.ArrLow)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Uses the high and low of the current symbol data; the calculation takes no periods.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
    '--------------------------------------------------------------------------------
    '       Function : Trading Range
    '    Description : Calculate the Trading Range indicator
    '      Arguments : afHigh = Series of highs
    '                   afLow = Series of lows
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRA", "OTIndi2009.CTradingRange", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Long)> _
    Public Function TradingRange(ByVal afHigh() As Single, ByVal afLow() As Single) As Single()
        '
        ' Initialise any variables here
        '
        Dim STrace As String = String.Empty
        ' Receives the trading range series from indTradingRange; this is the only output array.
        Dim afTradingRanges() As Single
        '
        '   Error handler
        '
        Try
            '
            ' Call the shared indicator function
            '
            If moIndicators.indTradingRange(0, afHigh.Length, afHigh, afLow, afTradingRanges) Then
                '
                ' Clean the result
                '
                OTIndi2009.CIndicatorLib.CleanData(afTradingRanges)
            Else
                ' The failure flag is set before the replacement series is built, the same order
                ' as every other indicator here.
                _SetVBAFailure(True)
                ' Zeros of afHigh's length replace the result; afLow must be at least that long
                ' for the call above.
                ReDim afTradingRanges(afHigh.Length - 1)
            End If
            ' Set return value
            TradingRange = afTradingRanges
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), STrace)
            ' Logs the managed stack followed by the native trace collected during the filter.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + STrace, False)
        End Try
    End Function
End Module
