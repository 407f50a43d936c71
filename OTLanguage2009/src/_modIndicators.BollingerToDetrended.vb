' Exposes Bollinger band, Bull Power, Chaikin, Chande momentum, choppiness, commodity channel,
' commodity selection and detrended price indicators to the scripting language, most of them as
' pairs of overloads. The overload without arrays reads the current symbol's series from
' SymbolData and forwards them to the overload that takes arrays. That overload calls the matching
' routine on the shared moIndicators object, starting at index 0 and spanning the input length. On
' success the output goes through OTIndi2009.CIndicatorLib.CleanData. When the routine returns
' False, the module failure flag is set through _SetVBAFailure and a zero-filled array of the
' input length is returned instead. Exceptions accepted by
' ObroVia.modOTError.FilterNativeException are logged with their native details, and the function
' then returns Nothing.
Partial Public Module _modIndicators

#Region "Basic Stack Frames"


#Region "Basic Technicals"

#Region "Bollinger Bands Lower"
    ''' <summary>
    ''' Both BollingerBandLower overloads carry the same BOL_LOWER attribute: the
    ''' OTIndi2009.CBollingerBands class, the close series "C" as input, and ShortsOnly. The "C"
    ''' letter matches the single SymbolData.ArrClose array that this overload forwards.
    ''' </summary>
    <Editor.CProperty( _
         "BOL_LOWER", _
         "OTIndi2009.CBollingerBands", _
         "Indicator", _
         "", _
         "", _
         "C", _
         Editor.CProperty.enuLongsShorts.ShortsOnly)> _
    <Editor.COTLanguageFunctions()> _
    Public Function BollingerBandLower( _
        ByVal nPeriods As Integer, _
        ByVal fDeviations As Single) As Single()
        ' FilterNativeException fills this with native exception information, which the handler
        ' appends after the managed stack trace in the log text.
        Dim sError As String = String.Empty
        Dim afResult As Single()

        ' Only forwards the current symbol's closes; the array overload computes the band and has
        ' its own handler, so this try guards the forwarding step.
        Try
            afResult = BollingerBandLower( _
                SymbolData.ArrClose, _
                nPeriods, _
                fDeviations)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ' Reached only when FilterNativeException returns True; otherwise the When clause lets
            ' the exception propagate to the caller unlogged. After logging, afResult was never
            ' assigned, so the function returns Nothing.
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        ' Holds whatever the array overload produced: a cleaned band, a zero-filled array after a
        ' library failure, or Nothing after a logged exception.
        Return afResult
    End Function

    ''' <summary>
    ''' Takes any close-like series, so the lower band can be computed on derived arrays as well as
    ''' on SymbolData.ArrClose.
    ''' </summary>
    <Editor.CProperty( _
        "BOL_LOWER", _
        "OTIndi2009.CBollingerBands", _
        "Indicator", _
        "", _
        "", _
        "C", _
        Editor.CProperty.enuLongsShorts.ShortsOnly)> _
    <Editor.COTLanguageFunctions()> _
    Public Function BollingerBandLower( _
        ByVal afData As Single(), _
        ByVal nPeriods As Integer, _
        ByVal fDeviations As Single) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()
        ' indBollingerBands fills several output arrays in one call. Only afResult is returned;
        ' the other three locals are dropped when the function exits.
        Dim afMiddle As Single()
        Dim afUpper As Single()
        Dim afTemp As Single()

        Try
            ' This overload takes the fourth of the four output arrays. The Middle overload takes
            ' the third and the Upper overload the first, so the argument position, not the
            ' local's name, decides which band comes back.
            If (moIndicators.indBollingerBands(0, afData.Length, afData, nPeriods, fDeviations, afMiddle, afUpper, afTemp, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' A False return is reported through the module failure flag rather than by
                ' throwing, so the script still receives an array it can index.
                _SetVBAFailure(True)
                ' ReDim yields afData.Length zero-valued Singles, so the result lines up bar for
                ' bar with the input. For example, 250 closes give indexes 0 to 249, all 0.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ' Logged with the managed stack trace plus the native details gathered in sError. Any
            ' exception the filter rejects propagates out of this function instead.
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        ' Reached only after a logged exception, so callers must handle a Nothing result as well
        ' as a zero-filled one.
        Return Nothing
    End Function

#End Region

#Region "Bollinger Bands Middle"
    ''' <summary>
    ''' BOL_MIDDLE is marked NoLongsShorts, unlike the ShortsOnly lower band and the LongsOnly upper
    ''' band; the class and the close input are the same.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
         "BOL_MIDDLE", _
         "OTIndi2009.CBollingerBands", _
         "Indicator", _
         "", _
         "", _
         "C", _
         Editor.CProperty.enuLongsShorts.NoLongsShorts)> _
    Public Function BollingerBandMiddle( _
        ByVal nPeriods As Integer, _
        ByVal fDeviations As Single) As Single()
        ' Receives native exception detail from the filter for the log entry.
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Forwards SymbolData.ArrClose with the caller's period and deviation values
            ' unchanged.
            afResult = _
                BollingerBandMiddle( _
                    SymbolData.ArrClose, _
                    nPeriods, _
                    fDeviations)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ' Runs only for exceptions the filter accepts; afResult then stays unassigned and
            ' Nothing is returned.
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function

    ''' <summary>
    ''' The array overload carries the same BOL_MIDDLE attribute values as the parameterless one.
    ''' </summary>
    <Editor.CProperty( _
         "BOL_MIDDLE", _
         "OTIndi2009.CBollingerBands", _
         "Indicator", _
         "", _
         "", _
         "C", _
         Editor.CProperty.enuLongsShorts.NoLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function BollingerBandMiddle( _
        ByVal afData As Single(), _
        ByVal nPeriods As Integer, _
        ByVal fDeviations As Single) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()
        ' afLower, afUpper and afTemp only receive the library's other outputs; their names need
        ' not match what the library writes into each position.
        Dim afLower As Single()
        Dim afUpper As Single()
        Dim afTemp As Single()

        Try
            ' afResult sits in the third output position, which is what makes this overload return
            ' the middle series. Moving it to another position would silently return a different
            ' band.
            If (moIndicators.indBollingerBands(0, afData.Length, afData, nPeriods, fDeviations, afLower, afUpper, afResult, afTemp)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' A library failure sets the failure flag instead of throwing.
                _SetVBAFailure(True)
                ' The fallback array has as many zero entries as afData, matching the shape a
                ' successful call returns.
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function

#End Region

#Region "Bollinger Bands Upper"
    ''' <summary>
    ''' BOL_UPPER is marked LongsOnly and, like the other two bands, reads only the close series.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
         "BOL_UPPER", _
         "OTIndi2009.CBollingerBands", _
         "Indicator", _
         "", _
         "", _
         "C", _
         Editor.CProperty.enuLongsShorts.LongsOnly)> _
    Public Function BollingerBandUpper( _
        ByVal nPeriods As Integer, _
        ByVal fDeviations As Single) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Forwards the current closes with the caller's period and deviation values.
            afResult = _
                BollingerBandUpper( _
                    SymbolData.ArrClose, _
                    nPeriods, _
                    fDeviations)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function

    ''' <summary>
    ''' Same attribute values as the parameterless BollingerBandUpper.
    ''' </summary>
    <Editor.CProperty( _
         "BOL_UPPER", _
         "OTIndi2009.CBollingerBands", _
         "Indicator", _
         "", _
         "", _
         "C", _
         Editor.CProperty.enuLongsShorts.LongsOnly)> _
    <Editor.COTLanguageFunctions()> _
    Public Function BollingerBandUpper( _
        ByVal afData As Single(), _
        ByVal nPeriods As Integer, _
        ByVal fDeviations As Single) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()
        Dim afLower As Single()
        Dim afMiddle As Single()
        Dim afTemp As Single()

        Try
            ' afResult is the first of the four output arrays here, the position that
            ' distinguishes the upper band from the lower and middle ones.
            If (moIndicators.indBollingerBands(0, afData.Length, afData, nPeriods, fDeviations, afResult, afLower, afMiddle, afTemp)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' The failure flag is raised, and a zeroed array sized to afData replaces the
                ' missing output.
                _SetVBAFailure(True)
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        ' Nothing is returned only on the logged exception path.
        Return Nothing
    End Function


#End Region

#End Region

#Region "Dynamic Techicals - Level 2"

#Region "Bull Power"
    ''' <summary>
    ''' BULL needs high and close ("H,C") and is marked for both longs and shorts. This overload
    ''' passes exactly those two SymbolData arrays, high first.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
         "BULL", _
         "OTIndi2009.CBullPower", _
         "Indicator", _
         "", _
         "", _
         "H,C", _
         Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function BullPower(ByVal nPeriods As Integer) As Single()

        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' High comes before close, the same order the array overload's parameters and the
            ' library call expect.
            afResult = BullPower( _
                SymbolData.ArrHigh, _
                SymbolData.ArrClose, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function

    ''' <summary>
    ''' Carries the same BULL attribute values as the parameterless overload.
    ''' </summary>
    <Editor.CProperty( _
         "BULL", _
         "OTIndi2009.CBullPower", _
         "Indicator", _
         "", _
         "", _
         "H,C", _
         Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function BullPower( _
        ByVal afHigh As Single(), _
        ByVal afClose As Single(), _
        ByVal nPeriods As Integer) As Single()

        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Only afHigh.Length is passed as the count, so afClose is expected to hold at least
            ' as many bars as afHigh. Here nPeriods follows the arrays in the library call.
            If (moIndicators.indBullPower(0, afHigh.Length, afHigh, afClose, nPeriods, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, the array whose length was passed to the
                ' library.
                ReDim afResult(afHigh.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function

#End Region

#Region "Chaikin Money Flow"
    ''' <summary>
    ''' CHMF reads four series, high, low, close and volume, matching the "H,L,C,V" list in the
    ''' attribute.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
         "CHMF", _
         "OTIndi2009.CChaikinMoneyFlow", _
         "Indicator", _
         "", _
         "", _
         "H,L,C,V", _
         Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function ChaikinMoneyFlow(ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Forwards the four SymbolData series in the same order as the attribute letters.
            afResult = ChaikinMoneyFlow( _
                SymbolData.ArrHigh, _
                SymbolData.ArrLow, _
                SymbolData.ArrClose, _
                SymbolData.ArrVolume, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CHMF attribute values as the parameterless overload.
    ''' </summary>
    <Editor.CProperty( _
         "CHMF", _
         "OTIndi2009.CChaikinMoneyFlow", _
         "Indicator", _
         "", _
         "", _
         "H,L,C,V", _
         Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ChaikinMoneyFlow( _
        ByVal afHigh As Single(), _
        ByVal afLow As Single(), _
        ByVal afClose As Single(), _
        ByVal afVolume As Single(), _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' indChaikinMoneyFlow takes nPeriods ahead of the price arrays, unlike indBullPower
            ' and indChoppiness, which take it after them. The count comes from afHigh, so the
            ' low, close and volume arrays must be at least as long.
            If (moIndicators.indChaikinMoneyFlow(0, afHigh.Length, nPeriods, afHigh, afLow, afClose, afVolume, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Failure sets the module flag and returns zeros sized to afHigh.
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function
#End Region

#Region "Chaikin Oscillator"
    ''' <summary>
    ''' Chaikin Oscillator takes no period argument, so the script-level call forwards only the four
    ''' SymbolData series.
    ''' </summary>
    <Editor.CProperty( _
        "CHOSC", _
        "OTIndi2009.CChaikinOsc", _
        "Indicator", _
        "", _
        "", _
        "H,L,C,V", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ChaikinOscillator() As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' High, low, close and volume are passed in the "H,L,C,V" order of the attribute.
            afResult = ChaikinOscillator( _
                SymbolData.ArrHigh, _
                SymbolData.ArrLow, _
                SymbolData.ArrClose, _
                SymbolData.ArrVolume)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CHOSC attribute values as the parameterless overload.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
        "CHOSC", _
        "OTIndi2009.CChaikinOsc", _
        "Indicator", _
        "", _
        "", _
        "H,L,C,V", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function ChaikinOscillator( _
        ByVal afHigh As Single(), _
        ByVal afLow As Single(), _
        ByVal afClose As Single(), _
        ByVal afVolume As Single()) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Besides the start index and the count from afHigh.Length, the library receives only
            ' the four arrays and the output, with no period or other tuning value.
            If (moIndicators.indChaikinOsc(0, afHigh.Length, afHigh, afLow, afClose, afVolume, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' On a False return the flag is set and a zero array of afHigh.Length replaces the
                ' output.
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function
#End Region

#Region "Chaikin Volatility"
    ''' <summary>
    ''' CHVTY reads only high and low ("H,L") plus a period.
    ''' </summary>
    <Editor.CProperty( _
        "CHVTY", _
        "OTIndi2009.CChaikinVolatility", _
        "Indicator", _
        "", _
        "", _
        "H,L", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ChaikinVolatility(ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Only the high and low series are forwarded; close and volume are not used by this
            ' indicator.
            afResult = ChaikinVolatility( _
                SymbolData.ArrHigh, _
                SymbolData.ArrLow, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CHVTY attribute values as the parameterless overload.
    ''' </summary>
    <Editor.CProperty( _
        "CHVTY", _
        "OTIndi2009.CChaikinVolatility", _
        "Indicator", _
        "", _
        "", _
        "H,L", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ChaikinVolatility( _
        ByVal afHigh As Single(), _
        ByVal afLow As Single(), _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' afHigh supplies the count, so afLow should cover the same bars; nPeriods comes after
            ' both arrays.
            If (moIndicators.indChaikinVolatility(0, afHigh.Length, afHigh, afLow, nPeriods, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Library failure is flagged, and a zero array of afHigh's length is returned in
                ' place of the output.
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function
#End Region

#Region "Chande Momentum Oscillator (CMO)"
    ''' <summary>
    ''' CMO reads only the close series and is marked for both longs and shorts.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
    "CMO", _
    "OTIndi2009.CChandeMomentum", _
    "Indicator", _
    "", _
    "", _
    "C", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function ChandeMomentumOscillator(ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Passes the current closes and the caller's period to the array overload.
            afResult = ChandeMomentumOscillator( _
                SymbolData.ArrClose, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CMO attribute values as the parameterless overload.
    ''' </summary>
    <Editor.CProperty( _
    "CMO", _
    "OTIndi2009.CChandeMomentum", _
    "Indicator", _
    "", _
    "", _
    "C", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function ChandeMomentumOscillator( _
        ByVal afData As Single(), _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' indChandeMomentumOscillator takes nPeriods before the data array.
            If (moIndicators.indChandeMomentumOscillator(0, afData.Length - 1, nPeriods, afData, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Failure is flagged, and afResult becomes afData.Length zeros.
                _SetVBAFailure(True)
                ReDim afResult(afData.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function
#End Region

#Region "Choppiness"
    ''' <summary>
    ''' CHP reads high, low and close ("H,L,C") plus a period.
    ''' </summary>
    <Editor.CProperty( _
        "CHP", _
        "OTIndi2009.CChoppiness", _
        "Indicator", _
        "", _
        "", _
        "H,L,C", _
        Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function Choppiness( _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Forwards high, low and close in attribute order, followed by the period.
            afResult = Choppiness( _
                SymbolData.ArrHigh, _
                SymbolData.ArrLow, _
                SymbolData.ArrClose, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CHP attribute values as the parameterless overload.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
        "CHP", _
        "OTIndi2009.CChoppiness", _
        "Indicator", _
        "", _
        "", _
        "H,L,C", _
        Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function Choppiness( _
        ByVal afHigh As Single(), _
        ByVal afLow As Single(), _
        ByVal afClose As Single(), _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' The count comes from afHigh, so the low and close arrays should match its length;
            ' nPeriods follows the three arrays.
            If (moIndicators.indChoppiness(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' A False return sets the failure flag and yields a zero array sized to afHigh.
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function
#End Region

#Region "Commodity Channel Index"
    ''' <summary>
    ''' CCI reads high, low and close ("H,L,C") plus a period, and is marked for both longs and
    ''' shorts.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
        "CCI", _
        "OTIndi2009.CCCI", _
        "Indicator", _
        "", _
        "", _
        "H,L,C", _
        Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function CommodityChannelIndex( _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' The three series are forwarded in the order the attribute lists them.
            afResult = CommodityChannelIndex( _
                SymbolData.ArrHigh, _
                SymbolData.ArrLow, _
                SymbolData.ArrClose, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CCI attribute values as the parameterless overload.
    ''' </summary>
    <Editor.CProperty( _
         "CCI", _
         "OTIndi2009.CCCI", _
         "Indicator", _
         "", _
         "", _
         "H,L,C", _
         Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function CommodityChannelIndex( _
        ByVal afHigh As Single(), _
        ByVal afLow As Single(), _
        ByVal afClose As Single(), _
        ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' indCCI uses the same argument layout as indChoppiness: start index, count, the three
            ' arrays, the period, then the output.
            If (moIndicators.indCCI(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Failure is flagged, and a zero array of afHigh.Length is returned.
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return Nothing
    End Function
#End Region

#Region "Commodity Selection Index"
    ''' <summary>
    ''' CSI reads high, low and close and, besides the period, takes a commission value that is
    ''' passed straight through to the library.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
        "CSI", _
        "OTIndi2009.CCommoditySelectionIndex", _
        "Indicator", _
        "", _
        "", _
        "H,L,C", _
        Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function CommoditySelectionIndex( _
        ByVal nPeriods As Integer, _
        ByVal fCommission As Single) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Forwards the three series, the period and the commission unchanged.
            afResult = CommoditySelectionIndex( _
                SymbolData.ArrHigh, _
                SymbolData.ArrLow, _
                SymbolData.ArrClose, _
                nPeriods, _
                fCommission)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        Return afResult
    End Function
    ''' <summary>
    ''' Same CSI attribute values as the parameterless overload.
    ''' </summary>
    <Editor.CProperty( _
        "CSI", _
        "OTIndi2009.CCommoditySelectionIndex", _
        "Indicator", _
        "", _
        "", _
        "H,L,C", _
        Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function CommoditySelectionIndex( _
        ByVal afHigh As Single(), _
        ByVal afLow As Single(), _
        ByVal afClose As Single(), _
        ByVal nPeriods As Integer, _
        ByVal fCommission As Single) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Holds the symbol object whose Margin and PriceFactor the library needs besides the
            ' price arrays.
            Dim oSymbol As ObroVia.INSSymbol

            ' SymbolData is reached through ObroVia.IOTDP here because GetSymbolObject is called
            ' on that interface.
            Dim oDB As ObroVia.IOTDP = SymbolData

            ' The symbol object is fetched before the type check, so it is obtained, and later
            ' disposed, for every symbol type.
            oSymbol = oDB.GetSymbolObject

            ' AndAlso skips the library call for any symbol type other than Contract, so such
            ' symbols always take the failure branch. For example, a non-contract symbol with 100
            ' bars gets 100 zeros and the failure flag, without indCommoditySelectionIndex ever
            ' being called.
            If (SymbolData.SymbolType = ObroVia.enuSymbolType.Contract AndAlso _
                moIndicators.indCommoditySelectionIndex(0, afHigh.Length, afHigh, afLow, afClose, oSymbol.Margin, oSymbol.PriceFactor, nPeriods, fCommission, afResult)) Then
                OTIndi2009.CIndicatorLib.CleanData(afResult)
            Else
                ' Reached when the symbol is not a contract or when the library returns False; the
                ' two cases cannot be told apart from the result.
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If

            ' Disposed after either branch, once Margin and PriceFactor have been read for the
            ' call.
            oSymbol.Dispose()

            Return afResult
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ' Logs exceptions from the symbol lookup as well as from the library call.
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        ' Reached only on the logged exception path.
        Return Nothing
    End Function
#End Region

#Region "Detrended Price Oscillator (DPO)"
    ''' <summary>
    ''' DPO reads only the close series and is marked for both longs and shorts.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty( _
    "DPO", _
    "OTIndi2009.CDetrendedPriceOscillator", _
    "Indicator", _
    "", _
    "", _
    "C", _
    Editor.CProperty.enuLongsShorts.BothLongsShorts)> _
    Public Function DetrendedPriceOscillator(ByVal nPeriods As Integer) As Single()
        Dim sError As String = String.Empty
        Dim afResult As Single()

        Try
            ' Forwards SymbolData.ArrClose and the period to the overload that takes a close
            ' array.
            afResult = DetrendedPriceOscillator( _
                SymbolData.ArrClose, _
                nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException( _
            System.Runtime.InteropServices.Marshal.GetExceptionPointers, _
            sError)

            ' Runs only for exceptions the filter accepts; afResult then stays unassigned.
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, _
                False)
        End Try

        ' Holds the forwarded result, or Nothing after a logged exception.
        Return afResult
    End Function

#End Region

#End Region

#End Region

End Module
