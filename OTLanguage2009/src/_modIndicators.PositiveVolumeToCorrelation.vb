' Exposes indicator functions to the scripting language, mostly as overload pairs. The shorter
' overload reads its series from SymbolData (closes, volumes, highs, lows), or gets a reference
' symbol's closes through GetClose, and forwards them to the array overload. The array overload
' makes one moIndicators call that fills an output array and returns a success flag. On success
' the array goes through CIndicatorLib.CleanData. On failure _SetVBAFailure(True) is set and a
' zero-filled array as long as the input is returned. Every method wraps its work in a filtered
' Catch that logs through modOTError and then returns Nothing.
Imports System.Math
Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTIndi2009

Partial Public Module _modIndicators

    ''' <summary>
    ''' Reads the current symbol's close and volume series and hands both to the array overload
    ''' below, which does all the computing and failure handling.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("PVI", "OTIndi2009.CPosVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    Public Function PositiveVolumeIndex() As Single()
        Const THIS_PROC As String = "PositiveVolumeIndex()"
        Dim sNative As String = String.Empty

        Try
            ' The array overload logs its own failures, so this handler mainly covers exceptions
            ' raised while the SymbolData arrays are being read.
            Return PositiveVolumeIndex(SymbolData.ArrClose, SymbolData.ArrVolume)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            ' Reached only when FilterNativeException returns True. A When filter runs before the
            ' stack unwinds, so Marshal.GetExceptionPointers still describes the original fault.
            ' Exceptions the filter rejects are not caught here and go on to the caller. There is
            ' no Return after End Try, so after logging the function returns Nothing rather than
            ' an array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Takes explicit close and volume arrays. Only afClose.Length is passed as the count, and
    ''' nothing in this method compares afVolume's length with it.
    ''' </summary>
    <Editor.CProperty("PVI", "OTIndi2009.CPosVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function PositiveVolumeIndex(ByVal afClose() As Single, _
                                        ByVal afVolume() As Single) As Single()
        Const THIS_PROC As String = "PositiveVolumeIndex(afIn)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' afRet is not assigned anywhere on the success path, so its contents come entirely
            ' from this call. A False result sends control to the fallback branch instead of
            ' throwing.
            If moIndicators.indPosVolumeIndex(0, afClose.Length, afClose, afVolume, afRet) Then
                ' The computed series goes through the shared CIndicatorLib.CleanData routine
                ' before being returned. Every array overload in this module does the same, so all
                ' indicator results get identical post-processing.
                CIndicatorLib.CleanData(afRet)
            Else
                ' Records the failure for the scripting layer rather than raising an error, so the
                ' script keeps running with the placeholder result built next.
                _SetVBAFailure(True)
                ' ReDim with upper bound Length - 1 gives one zero-valued slot per input bar. For
                ' example, 250 closes give indices 0 to 249, all 0. An empty input gives ReDim
                ' afRet(-1), a zero-length array. Either way the output length matches the input
                ' on this branch.
                ReDim afRet(afClose.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            ' Same logging as the wrapper. A caught exception here makes this overload return
            ' Nothing, and the parameterless overload passes that Nothing on unchanged.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                                        "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Uses only the current symbol's closes. The two period counts are forwarded in the same order
    ''' to the array overload.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("PRO", "OTIndi2009.CPriceOscillator", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    Public Function PriceOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const THIS_PROC As String = "PriceOscillator(afIn)"
        Dim sNative As String = String.Empty

        Try
            Return PriceOscillator(SymbolData.ArrClose, nPeriods1, nPeriods2)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Array form: any single series can be supplied, not just closes.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("PRO", "OTIndi2009.CPriceOscillator", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function PriceOscillator(ByVal afData() As Single, _
                                ByVal nPeriods1 As Integer, _
                                ByVal nPeriods2 As Integer) As Single()
        Const THIS_PROC As String = "PriceOscillator(afIn)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' nPeriods1 and nPeriods2 reach indPriceOscillator unchanged and in this order. No
            ' range or ordering check is made here, so swapping them at the call site changes the
            ' result without any error.
            If moIndicators.indPriceOscillator(0, afData.Length, afData, nPeriods1, nPeriods2, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                                        "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Single-period form over the current symbol's closes.
    ''' </summary>
    <Editor.CProperty("ROC", "OTIndi2009.CPriceRateChange", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    <Editor.COTLanguageFunctions()> _
    Public Function PriceRateOfChange(ByVal nPeriods As Integer) As Single()
        Const THIS_PROC As String = "PriceRateOfChange(nPeriods)"
        Dim sNative As String = String.Empty

        Try
            Return PriceRateOfChange(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                                        "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Works on any supplied series. Whether a period longer than the series is accepted is decided
    ''' by indPriceRateOfChange; this method only reacts to its success flag.
    ''' </summary>
    <Editor.CProperty("ROC", "OTIndi2009.CPriceRateChange", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function PriceRateOfChange(ByVal afData() As Single, _
                                      ByVal nPeriods As Integer) As Single()
        Const THIS_PROC As String = "PriceRateOfChange(afIn, nPeriods)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' afData.Length is the count. If nPeriods is rejected, the result is the zero-filled
            ' array of the same length.
            If moIndicators.indPriceRateOfChange(0, afData.Length, afData, nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                                        "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Supplies the high, low and close series together. nLBMin and nLBMax are passed through
    ''' untouched as the lookback bounds.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("RWI_HIGH", "OTIndi2009.CRandomWalk", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Shorts _
            )> _
    Public Function RandomWalkHigh(ByVal nLBMin As Integer, _
                                   ByVal nLBMax As Integer) As Single()
        Const THIS_PROC As String = "RandomWalkHigh(nLBMin, nLBMax)"
        Dim sNative As String = String.Empty

        Try
            ' The three series are read from SymbolData in high, low, close order, matching the
            ' array overload's parameter order.
            Return RandomWalkHigh(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nLBMin, nLBMax)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Shares indRandomWalk with RandomWalkLow. That call fills several output arrays, and this
    ''' overload returns the one in the first output position.
    ''' </summary>
    <Editor.CProperty("RWI_HIGH", "OTIndi2009.CRandomWalk", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RandomWalkHigh(ByVal afHigh() As Single, _
                                   ByVal afLow() As Single, _
                                   ByVal afClose() As Single, _
                                   ByVal nLBMin As Integer, _
                                   ByVal nLBMax As Integer) As Single()
        Const THIS_PROC As String = "RandomWalkHigh(afIn)"
        Dim sNative As String = String.Empty

        Dim adRet() As Single
        Dim adTmp1() As Single
        Dim adTmp2() As Single
        Dim adTmp3() As Single

        Try
            ' Output order matters here. adRet occupies the first output slot, while adTmp1 and
            ' adTmp2 take the others and are then discarded. RandomWalkLow passes adTmp1 first and
            ' adRet second, so swapping these two arguments would swap what the two functions
            ' return.
            If moIndicators.indRandomWalk(0, afHigh.Length, afHigh, afLow, afClose, nLBMin, nLBMax, _
                    adRet, adTmp1, adTmp2) Then
                CIndicatorLib.CleanData(adRet)
            Else
                _SetVBAFailure(True)
                ' The fallback length comes from afHigh alone, the same array whose length was
                ' passed as the count.
                ReDim adRet(afHigh.Length - 1)
            End If

            Return adRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Counterpart of RandomWalkHigh over the same three current-symbol series and lookback bounds.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("RWI_LOW", "OTIndi2009.CRandomWalk", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Ints _
            )> _
    Public Function RandomWalkLow(ByVal nLBMin As Integer, _
                                  ByVal nLBMax As Integer) As Single()
        Const THIS_PROC As String = "RandomWalkLow(nLBMin, nLBMax)"
        Dim sNative As String = String.Empty

        Try
            ' Same series order as RandomWalkHigh's wrapper: high, low, then close.
            Return RandomWalkLow(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nLBMin, nLBMax)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Array form of the counterpart. It runs the whole indRandomWalk computation again, so
    ''' requesting both functions on the same data costs two full indicator calls.
    ''' </summary>
    <Editor.CProperty("RWI_LOW", "OTIndi2009.CRandomWalk", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Ints)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RandomWalkLow(ByVal afHigh() As Single, _
                                  ByVal afLow() As Single, _
                                  ByVal afClose() As Single, _
                                  ByVal nLBMin As Integer, _
                                  ByVal nLBMax As Integer) As Single()
        Const THIS_PROC As String = "RandomWalkLow(afIn)"
        Dim sNative As String = String.Empty

        Dim adRet() As Single
        Dim adTmp1() As Single
        Dim adTmp2() As Single
        Dim adTmp3() As Single

        Try
            ' adRet is placed in the second output slot, so this method returns that series.
            ' adTmp1 and adTmp2 receive the other outputs, which are discarded.
            If moIndicators.indRandomWalk(0, afHigh.Length, _
                                          afHigh, afLow, afClose, nLBMin, nLBMax, adTmp1, adRet, adTmp2) Then
                CIndicatorLib.CleanData(adRet)
            Else
                _SetVBAFailure(True)
                ReDim adRet(afHigh.Length - 1)
            End If

            Return adRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Compares the current closes with sRefSymbol's closes. It delegates to the three-argument
    ''' array overload, which always uses percent units.
    ''' </summary>
    <Editor.CProperty("RS", "OTIndi2009.CRelativeStrength", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RelativeStrength(ByVal nPeriods As Integer, _
                                     ByVal sRefSymbol As String) As Single()
        Const THIS_PROC As String = "RelativeStrength(nPeriods, sRefSymbol)"
        Dim sNative As String = String.Empty

        Try
            ' The reference series is not fetched here; the array overload calls
            ' GetClose(sRefSymbol) itself.
            Return RelativeStrength(SymbolData.ArrClose, nPeriods, sRefSymbol)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Identical to the overload that takes nUnit, except that the unit is fixed to
    ''' enuUnitType.eUnit_Percent.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("RS", "OTIndi2009.CRelativeStrength", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    Public Function RelativeStrength(ByVal afData() As Single, _
                                     ByVal nPeriods As Integer, _
                                     ByVal sRefSymbol As String) As Single()
        Const THIS_PROC As String = "RelativeStrength(afIn, nPeriods, sRefSymbol)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single
        Dim adMult() As Single

        Try
            ' GetClose(sRefSymbol) is evaluated at call time, inside the Try, so a failure to
            ' fetch the reference series is also covered by the handler below. The count is
            ' afData.Length, and the reference series' length is not checked against it here.
            If moIndicators.indRelativeStrength(0, afData.Length, nPeriods, enuUnitType.eUnit_Percent, _
                         afData, GetClose(sRefSymbol), afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Variant where the caller chooses the unit instead of accepting percent.
    ''' </summary>
    <Editor.CProperty("RS", "OTIndi2009.CRelativeStrength", "Indicator", """$SPX""", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RelativeStrength(ByVal nPeriods As Integer, _
                                     ByVal sRefSymbol As String, _
                                     ByVal nUnit As enuUnitType) As Single()
        Const THIS_PROC As String = "RelativeStrength(nPeriods, sRefSymbol, nUnit)"
        Dim sNative As String = String.Empty

        Try
            ' Passes the unit through to the four-argument array overload.
            Return RelativeStrength(SymbolData.ArrClose, nPeriods, sRefSymbol, nUnit)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Array form with a caller-chosen unit. Apart from nUnit it behaves exactly like the
    ''' percent-only overload.
    ''' </summary>
    <Editor.CProperty("RS", "OTIndi2009.CRelativeStrength", "Indicator", """$SPX""", "", "", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    <Editor.COTLanguageFunctions()> _
    Public Function RelativeStrength(ByVal afData() As Single, _
                                     ByVal nPeriods As Integer, _
                                     ByVal sRefSymbol As String, _
                                     ByVal nUnit As enuUnitType) As Single()
        Const THIS_PROC As String = "RelativeStrength(afIn, nPeriods, sRefSymbol, nUnit)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single
        Dim adMult() As Single

        Try
            ' nUnit goes where the other overload hard-codes eUnit_Percent. The reference series
            ' is again read through GetClose, with afData.Length as the count.
            If moIndicators.indRelativeStrength(0, afData.Length, nPeriods, nUnit, _
                         afData, GetClose(sRefSymbol), afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Single-period form over the current symbol's closes.
    ''' </summary>
    <Editor.CProperty("RSI", "OTIndi2009.CRelStrengthIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RelativeStrengthIndex(ByVal nPeriods As Integer) As Single()
        Const THIS_PROC As String = "RelativeStrengthIndex(nPeriods)"
        Dim sNative As String = String.Empty

        Try
            ' Delegates to the array overload, which makes the indicator call and handles the
            ' fallback.
            Return RelativeStrengthIndex(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Accepts any series. nPeriods is forwarded unchanged to indRelStrengthIndex.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("RSI", "OTIndi2009.CRelStrengthIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    Public Function RelativeStrengthIndex(ByVal afData() As Single, _
                                          ByVal nPeriods As Integer) As Single()
        Const THIS_PROC As String = "RelativeStrengthIndex(afIn, nPeriods)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' On True the filled afRet is post-processed. On False the zero-filled array below
            ' replaces it.
            If moIndicators.indRelStrengthIndex(0, afData.Length, afData, nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                            "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Two independent period counts, nPeriods and lStdDevPeriods, are forwarded unchanged in that
    ''' order.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("RVI", "OTIndi2009.CRelativeVolatilityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    Public Function RelativeVolatilityIndex(ByVal nPeriods As Integer, _
                                            ByVal lStdDevPeriods As Integer) As Single()
        Const THIS_PROC As String = "RelativeVolatilityIndex(nPeriods, lStdDevPeriods)"
        Dim sNative As String = String.Empty

        Try
            ' Uses the current closes as the single input series.
            Return RelativeVolatilityIndex(SymbolData.ArrClose, nPeriods, lStdDevPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Array form. Neither period count is checked here; if either is rejected, the result is the
    ''' zero-filled array.
    ''' </summary>
    <Editor.CProperty("RVI", "OTIndi2009.CRelativeVolatilityIndex", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RelativeVolatilityIndex(ByVal afData() As Single, _
                                            ByVal nPeriods As Integer, _
                                            ByVal lStdDevPeriods As Integer) As Single()
        Const THIS_PROC As String = "RelativeVolatilityIndex(afIn, nPeriods, lStdDevPeriods)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' Both period counts are passed after the data array and before the output array.
            If moIndicators.indRelativeVolatilityIndex(0, afData.Length, afData, nPeriods, lStdDevPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Takes no parameters, so the result depends only on the current symbol's closes.
    ''' </summary>
    <Editor.CProperty("RAP", "OTIndi2009.CRunningAveragePrice", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    <Editor.COTLanguageFunctions()> _
    Public Function RunningAveragePrice() As Single()
        Const THIS_PROC As String = "RunningAveragePrice()"
        Dim sNative As String = String.Empty

        Try
            ' Delegates to the array overload with the current closes.
            Return RunningAveragePrice(SymbolData.ArrClose)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Any series can be supplied; there are no tuning parameters.
    ''' </summary>
    <Editor.CProperty("RAP", "OTIndi2009.CRunningAveragePrice", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function RunningAveragePrice(ByVal afData() As Single) As Single()
        Const THIS_PROC As String = "RunningAveragePrice(afIn)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' The whole series length is passed as the count, with the result filled into afRet.
            If moIndicators.indRunningAveragePrice(0, afData.Length, afData, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' The public order here is (nPeriods, sSymbol), but the array overload takes both series first
    ''' and the period count last.
    ''' </summary>
    <Editor.CProperty("CORRNORM", "OTIndi2009.CCorrelationNormalized", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    <Editor.COTLanguageFunctions()> _
    Public Function CorrelationNormalized(ByVal nPeriods As Integer, _
                                          ByVal sSymbol As String) As Single()
        Const THIS_PROC As String = "CorrelationNormalized(nPeriods, sSymbol)"
        Dim sNative As String = String.Empty

        Try
            ' The current closes become the first series and sSymbol's closes the second. The
            ' first series sets the count, so swapping them changes which length governs the
            ' computation.
            Return CorrelationNormalized(SymbolData.ArrClose, GetClose(sSymbol), nPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' afData1 alone sets both the count and the fallback length. Nothing here compares afData2's
    ''' length with afData1's.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("CORRNORM", "OTIndi2009.CCorrelationNormalized", "Indicator", "", "", "", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    Public Function CorrelationNormalized(ByVal afData1() As Single, _
                                          ByVal afData2() As Single, _
                                          ByVal nPeriods As Integer) As Single()
        Const THIS_PROC As String = "CorrelationNormalized(afIn, nPeriods)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' The two series are passed in argument order, followed by nPeriods and the output
            ' array.
            If moIndicators.indCorrelationNormalized(0, afData1.Length, afData1, afData2, nPeriods, _
                    afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData1.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

    ''' <summary>
    ''' Only an array form exists, so a script supplies both series itself, for example the current
    ''' closes and the closes returned by GetClose for another symbol.
    ''' </summary>
    <Editor.CProperty("CORR", "", "Indicator", "C, GetClose(""$SPX""), 50", "", "", Editor.CProperty.enuLongsShorts.Longs _
            )> _
    <Editor.COTLanguageFunctions()> _
    Public Function Correlation(ByVal afData1() As Single, _
                               ByVal afData2() As Single, _
                               ByVal nPeriods As Integer) As Single()
        Const THIS_PROC As String = "Correlation(afIn, afData2, nPeriods)"
        Dim sNative As String = String.Empty

        Dim afRet() As Single

        Try
            ' afData1.Length is the count. afData2 is passed as is, with no length check in this
            ' method.
            If moIndicators.indCorrelation(0, afData1.Length, _
                    afData1, afData2, nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ' The fallback again follows afData1, so a failed call returns a zero-filled array
                ' with one slot per bar of the first series.
                ReDim afRet(afData1.Length - 1)
            End If

            Return afRet

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            ' As in every method here, a filtered exception is logged with its native details and
            ' the function then returns Nothing.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try

    End Function

End Module
