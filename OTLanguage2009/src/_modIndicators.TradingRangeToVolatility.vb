' Exposes a set of price indicators to the scripting language, each as a pair of overloads: one
' reads the current symbol's open, high, low or close arrays from SymbolData and forwards them,
' and the other hands explicit arrays to the matching moIndicators routine over the whole series.
' On success the routine's output goes through CIndicatorLib.CleanData before being returned. On
' failure, _SetVBAFailure(True) is raised and a zero-filled array as long as the first input is
' returned. Exceptions accepted by FilterNativeException are logged with the native stack text,
' and the function then returns whatever its return variable holds.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Module _modIndicators


    '##CPROPERTY  TRC "OTIndi2009.CTradingRangeToClose" "Indicator" "" "" "H,L,C"
    '##DESCRIPTION Trading Range To Close
    '##SEEALSO TradingRangeToClose CIndicators.indTradingRangeToClose
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRC", "OTIndi2009.CTradingRangeToClose", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TradingRangeToClose() As Single()
        ' Starts empty and is passed to FilterNativeException along with the exception pointers,
        ' so the catch block can append whatever native stack text the filter leaves in it.
        Dim strNativeStack As String = String.Empty

        ' The filter runs before the stack unwinds, which is why Marshal.GetExceptionPointers can
        ' still describe the failing frame; exceptions the filter declines are not caught here and
        ' propagate to the caller.
        Try
            ' Forwards the current symbol's high, low and close series. Exceptions that escape the
            ' array overload are offered to the same filter again here, so a declined one passes
            ' through both levels.
            Return TradingRangeToClose(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ' Inside a Catch, VB fills Err.Number and Err.Description from the caught exception.
            ' Nothing is rethrown, so execution reaches End Function, and because the Return above
            ' never completed the caller receives Nothing rather than an array.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Array overload, also called by the parameterless form. The series are expected to line up
    ''' bar for bar, since only afHigh's length is passed as the count, and afLow and afClose are
    ''' not compared with it here.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRC", "OTIndi2009.CTradingRangeToClose", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TradingRangeToClose(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Start index 0 and count afHigh.Length request the full series. The function's own
            ' return variable is passed as the output argument, and it is that variable which
            ' CleanData then processes and the function returns. True selects the CleanData path
            ' and False the fallback.
            If (moIndicators.indTradingRangeToClose(0, afHigh.Length, afHigh, afLow, afClose, TradingRangeToClose) = True) Then
                ' Called only on the success path. Its return value is ignored, so any cleanup it
                ' performs has to act on the array object it is given.
                OTIndi2009.CIndicatorLib.CleanData(TradingRangeToClose)
            Else
                ' Reports the failure through _SetVBAFailure instead of throwing, so the caller
                ' still receives a series of the expected length.
                _SetVBAFailure(True)
                ' ReDim without Preserve discards anything the routine left and allocates zeros.
                ' With 250 input bars this gives indices 0 to 249, all 0. With an empty input,
                ' Length - 1 is -1, and the result is an empty array.
                ReDim TradingRangeToClose(afHigh.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  TRII "OTIndi2009.CTrendIntensityIndex" "Indicator" "" "" "C"
    '##DESCRIPTION Trend Intensity Index
    '##SEEALSO TrendIntensityIndex CIndicators.indTrendIntensityIndex
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRII", "OTIndi2009.CTrendIntensityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrendIntensityIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Only the close series is used. nPeriods1 and nPeriods2 are forwarded unchanged and
            ' in the same order, with no range check at this level, so unsuitable values are left
            ' for indTrendIntensityIndex to reject.
            Return TrendIntensityIndex(SymbolData.ArrClose, nPeriods1, nPeriods2)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Length comes from afData, the single input series. An afData of Nothing makes afData.Length
    ''' throw inside the Try, and that exception then goes through the native-exception filter like
    ''' any other.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRII", "OTIndi2009.CTrendIntensityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrendIntensityIndex(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' The two periods sit between the data array and the output argument in
            ' indTrendIntensityIndex's argument list.
            If (moIndicators.indTrendIntensityIndex(0, afData.Length, afData, nPeriods1, nPeriods2, TrendIntensityIndex) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(TrendIntensityIndex)
            Else
                _SetVBAFailure(True)
                ' The fallback mirrors afData's length, so a failed call still yields one value
                ' per input bar.
                ReDim TrendIntensityIndex(afData.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  TRIX "OTIndi2009.CTrix" "Indicator" "" "" "C"
    '##DESCRIPTION Triple Exponential Average
    '##SEEALSO TripleExponentialAverage CIndicators.indTrix
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRIX", "OTIndi2009.CTrix", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TripleExponentialAverage(ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Delegates with the close series; nPeriods is passed through without validation.
            Return TripleExponentialAverage(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Same shape with a single period: indTrix receives the return variable as its output,
    ''' CleanData runs on success, and a zero array of afData's length is returned on failure.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRIX", "OTIndi2009.CTrix", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TripleExponentialAverage(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Whole-series request again: start 0, count afData.Length, then the one period, then
            ' the output.
            If (moIndicators.indTrix(0, afData.Length, afData, nPeriods, TripleExponentialAverage) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(TripleExponentialAverage)
            Else
                _SetVBAFailure(True)
                ReDim TripleExponentialAverage(afData.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  TRIX_MOM "OTIndi2009.CTrixMomentum" "Indicator" "" "" "C"
    '##DESCRIPTION Trix Momentum
    '##SEEALSO TrixMomentum CIndicators.indTrixMomentum
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRIX_MOM", "OTIndi2009.CTrixMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrixMomentum(ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Delegates with the close series and the unchanged period.
            Return TrixMomentum(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Same argument shape as TripleExponentialAverage; the two overload pairs differ only in the
    ''' routine called and the code and class they are registered under.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("TRIX_MOM", "OTIndi2009.CTrixMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrixMomentum(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' indTrixMomentum takes start, count, data, period and output in the same order as
            ' indTrix.
            If (moIndicators.indTrixMomentum(0, afData.Length, afData, nPeriods, TrixMomentum) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(TrixMomentum)
            Else
                _SetVBAFailure(True)
                ReDim TrixMomentum(afData.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  TYPICAL "OTIndi2009.CTypicalPrice" "Indicator" "" "" "H,L,C"
    '##DESCRIPTION Typical Price
    '##SEEALSO TypicalPrice CIndicators.indTypicalPrice
    <Editor.COTLanguageFunctions(), Editor.CProperty("TYPICAL", "OTIndi2009.CTypicalPrice", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TypicalPrice() As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Takes no period: the result depends only on the three price series of the current
            ' symbol.
            Return TypicalPrice(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), Editor.CProperty("TYPICAL", "OTIndi2009.CTypicalPrice", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TypicalPrice(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' The count is taken from afHigh alone; afLow and afClose are passed as they are, with
            ' no length check here.
            If (moIndicators.indTypicalPrice(0, afHigh.Length, afHigh, afLow, afClose, TypicalPrice) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(TypicalPrice)
            Else
                _SetVBAFailure(True)
                ' On failure the zero array is sized from afHigh, matching the count that was
                ' requested.
                ReDim TypicalPrice(afHigh.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  ULT "OTIndi2009.CUltimateOscillator" "Indicator" "" "" "H,L,C"
    '##DESCRIPTION Ultimate Oscillator
    '##SEEALSO UltimateOscillator CIndicators.indUltimateOscillator
    <Editor.COTLanguageFunctions(), Editor.CProperty("ULT", "OTIndi2009.CUltimateOscillator", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function UltimateOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Three periods are forwarded in order, together with high, low and close.
            Return UltimateOscillator(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), Editor.CProperty("ULT", "OTIndi2009.CUltimateOscillator", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function UltimateOscillator(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' All three periods come after the price arrays and before the output argument.
            ' Reordering them here would hand each one to a different parameter of the routine.
            If (moIndicators.indUltimateOscillator(0, afHigh.Length, afHigh, afLow, afClose, nPeriods1, nPeriods2, nPeriods3, UltimateOscillator) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(UltimateOscillator)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, like the count passed above.
                ReDim UltimateOscillator(afHigh.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  VHF "OTIndi2009.CVerticalHorizontalFilter" "Indicator" "" "" "C"
    '##DESCRIPTION Vertical Horizontal Filter
    '##SEEALSO VerticalHorizontalFilter CIndicators.indVerticalHorizontalFilter
    <Editor.COTLanguageFunctions(), Editor.CProperty("VHF", "OTIndi2009.CVerticalHorizontalFilter", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function VerticalHorizontalFilter(ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Only the close series feeds this indicator; nPeriods is forwarded unchanged.
            Return VerticalHorizontalFilter(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), Editor.CProperty("VHF", "OTIndi2009.CVerticalHorizontalFilter", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function VerticalHorizontalFilter(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Whole-series request over afData with a single period.
            If (moIndicators.indVerticalHorizontalFilter(0, afData.Length, afData, nPeriods, VerticalHorizontalFilter) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(VerticalHorizontalFilter)
            Else
                _SetVBAFailure(True)
                ' A zero-filled array of afData's length is returned when
                ' indVerticalHorizontalFilter reports failure.
                ReDim VerticalHorizontalFilter(afData.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  VTY_BREAK "OTIndi2009.CVolatilityBreakout" "Indicator" "" "" "O,H,L,C"
    '##DESCRIPTION Volatility Breakout
    '##SEEALSO VolatilityBreakout CIndicators.indVolatilityBreakout
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTY_BREAK", "OTIndi2009.CVolatilityBreakout", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function VolatilityBreakout(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Uses all four price series with open first, which is why this is the only pair here
            ' that reads SymbolData.ArrOpen.
            Return VolatilityBreakout(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods1, nPeriods2)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' The first array here is afOpen, so its length sets both the count passed to the routine and
    ''' the size of the fallback array.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTY_BREAK", "OTIndi2009.CVolatilityBreakout", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function VolatilityBreakout(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Open, high, low and close are followed by the two periods and then the output
            ' argument.
            If (moIndicators.indVolatilityBreakout(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods1, nPeriods2, VolatilityBreakout) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(VolatilityBreakout)
            Else
                _SetVBAFailure(True)
                ' Sized from afOpen, not afHigh, because afOpen is the series whose length was
                ' requested.
                ReDim VolatilityBreakout(afOpen.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  VTYB_LOWER "OTIndi2009.CVolatilityBreakoutBands" "Indicator" "" "" "H,L,C"
    '##DESCRIPTION Volatility Breakout Lower
    '##SEEALSO VolatilityBreakoutLower CIndicators.indVolatilityBreakoutRange
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTYB_LOWER", "OTIndi2009.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function VolatilityBreakoutLower(ByVal nPeriods As Integer, ByVal fPercent As Single) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' The parameter is named fPercent here but lands in the array overload's fRange slot
            ' unchanged.
            Return VolatilityBreakoutLower(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fPercent)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Lower band. It shares indVolatilityBreakoutRange with VolatilityBreakoutUpper; that routine
    ''' takes two output arrays, and this overload keeps the second one and discards the first. The
    ''' attribute marks it Shorts, where most indicators here are marked Both.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTYB_LOWER", "OTIndi2009.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function VolatilityBreakoutLower(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fRange As Single) As Single()
        Dim strNativeStack As String = String.Empty
        ' Receives the output this function does not return. It starts as Nothing and is dropped
        ' when the function exits.
        Dim afDummy() As Single

        Try
            ' afDummy fills the first output slot and the return variable fills the second; the
            ' trailing argument is passed as Nothing. Swapping the two output arguments would make
            ' this function return the other band.
            If (moIndicators.indVolatilityBreakoutRange(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, fRange, afDummy, VolatilityBreakoutLower, Nothing) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(VolatilityBreakoutLower)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, the same length used for the count.
                ReDim VolatilityBreakoutLower(afHigh.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  VTYB_UPPER "OTIndi2009.CVolatilityBreakoutBands" "Indicator" "" "" "H,L,C"
    '##DESCRIPTION Volatility Breakout Upper
    '##SEEALSO VolatilityBreakoutUpper CIndicators.indVolatilityBreakoutRange
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTYB_UPPER", "OTIndi2009.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function VolatilityBreakoutUpper(ByVal nPeriods As Integer, ByVal fRange As Single) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Delegates with high, low and close plus the unchanged period and range.
            Return VolatilityBreakoutUpper(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fRange)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Mirror image of VolatilityBreakoutLower: the return variable takes the first output slot and
    ''' afDummy the second. The attribute marks this one Longs, where the lower band is Shorts.
    ''' </summary>
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTYB_UPPER", "OTIndi2009.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function VolatilityBreakoutUpper(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fRange As Single) As Single()
        Dim strNativeStack As String = String.Empty
        ' Collects the band this overload discards; it is never read after the call.
        Dim afDummy() As Single

        Try
            ' The output order is reversed from the lower-band overload. The same range routine
            ' therefore serves both functions, and each call keeps only the array in its own slot.
            If (moIndicators.indVolatilityBreakoutRange(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, fRange, VolatilityBreakoutUpper, afDummy, Nothing) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(VolatilityBreakoutUpper)
            Else
                _SetVBAFailure(True)
                ReDim VolatilityBreakoutUpper(afHigh.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    '##CPROPERTY  VTY_PRICE "OTIndi2009.CVolatilityPriceRatio" "Indicator" "" "" "H,L,C"
    '##DESCRIPTION Volatility-Price Ratio
    '##SEEALSO VolatilityPriceRatio CIndicators.indVolatilityPriceRatio
    <Editor.COTLanguageFunctions(), Editor.CProperty("VTY_PRICE", "OTIndi2009.CVolatilityPriceRatio", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function VolatilityPriceRatio(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Forwards high, low and close with both periods in their original order.
            Return VolatilityPriceRatio(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods1, nPeriods2)

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), Editor.CProperty("VTY_PRICE", "OTIndi2009.CVolatilityPriceRatio", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function VolatilityPriceRatio(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty

        Try
            ' Full-series request: start 0, count afHigh.Length, then the three price arrays, both
            ' periods and the output.
            If (moIndicators.indVolatilityPriceRatio(0, afHigh.Length, afHigh, afLow, afClose, nPeriods1, nPeriods2, VolatilityPriceRatio) = True) Then
                OTIndi2009.CIndicatorLib.CleanData(VolatilityPriceRatio)
            Else
                _SetVBAFailure(True)
                ' A failed ratio computation yields zeros of afHigh's length instead of an
                ' exception, after _SetVBAFailure has recorded the failure.
                ReDim VolatilityPriceRatio(afHigh.Length - 1)
            End If

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strNativeStack)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try
    End Function

End Module
