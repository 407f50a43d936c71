' Exposes price indicators to the scripting language as functions that return one Single per bar.
' Most indicators come as a pair of overloads. One takes only settings, reads the current symbol's
' open, high, low, close or volume arrays from SymbolData, and hands them to an overload that
' takes explicit arrays. That overload calls the matching routine on the shared moIndicators
' object. On True, the routine's output goes through CleanData. On False, _SetVBAFailure(True) is
' recorded and a zero array sized to the input is returned. Exceptions that FilterNativeException
' accepts are logged with its native detail and not rethrown.
Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia
Imports OTIndi2009.CIndicatorLib
Imports Editor
Imports Editor.CProperty


Partial Public Module _modIndicators

#Region "Indicators"
    '************************************************************************************
    '* Indicators
    '************************************************************************************
    'Object to hold my indicators


#Region "New Indicators Map"
    '************************************************************************************
    '* Detrended Price Oscillator (DPO)
    '************************************************************************************
    <CProperty("DPO", "OTIndi2009.CDetrendedPriceOscillator", "Indicator", , , "C", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function DetrendedPriceOscillator(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        ' Takes the series itself rather than reading SymbolData, so it can run on any Single
        ' array the script passes in, including another indicator's output.
        Const strProcName As String = "DetrendedPriceOscillator"
        ' strAPIInfo starts empty and is only read in the Catch, after FilterNativeException has
        ' been given it.
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' The routine gets a start of 0 and afData.Length as its second bound. The
            ' directional-index and forecast calls pass Length - 1 there instead, so match the
            ' convention of the routine being called when copying this pattern. On True, the array
            ' left in afOutput by the routine is the one cleaned and returned.
            If moIndicators.indDetrendedPriceOscillator(0, afData.Length, afData, nPeriods, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ' ReDim gives a zero-filled array of the input length, so the result still lines
                ' up bar for bar with afData. For example, 250 bars gives indices 0 to 249, all 0.
                ' CleanData is not applied to this fallback.
                ReDim afOutput(afData.Length - 1)
            End If

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            ' Reached only when FilterNativeException returns True for the current exception
            ' pointers; any other exception propagates to the caller. strAPIInfo goes to the
            ' filter, and its text is appended after the managed stack trace. After logging,
            ' control leaves the Try without a Return, so the function yields Nothing rather than
            ' an array.
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function


    '************************************************************************************
    '* Directional Index (DI) [minus]
    '************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("DI_MINUS", "OTIndi2009.CDirectionalIndexMinus", "Indicator", , , "H,L,C", enuLongsShorts.Eight)> _
    Public Function DirectionalIndexMinus(ByVal nPeriods As Integer) As Single()
        Const strProcName As String = "DirectionalIndexMinus"
        Dim strAPIInfo As String = String.Empty
        ' afOutput stays Nothing until the overload's result is assigned to it.
        Dim afOutput() As Single

        Try

            ' Overload resolution picks the four-argument version from the array arguments. That
            ' overload has its own Try, so this Catch only sees exceptions that escape it or arise
            ' while the SymbolData arrays are read.
            afOutput = DirectionalIndexMinus(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Computes from high, low and close arrays. afHigh alone sets the bound passed in and the size
    ''' of the zero fallback.
    ''' </summary>
    <CProperty("DI_MINUS", "OTIndi2009.CDirectionalIndexMinus", "Indicator", , , "H,L,C", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function DirectionalIndexMinus(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Const strProcName As String = "DirectionalIndexMinus"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' The second argument is afHigh.Length - 1, the last index. nPeriods comes before the
            ' data arrays in this routine's argument order, unlike the DPO call.
            If moIndicators.indDirectionalIndexMinus(0, afHigh.Length - 1, nPeriods, afHigh, afLow, afClose, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized from afHigh. For example, 3 high values gives ReDim
                ' afOutput(2), which is three zeros.
                ReDim afOutput(afHigh.Length - 1)
            End If

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            ' Same filter-and-log handling as the other functions; after logging, the return value
            ' is Nothing.
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function


    '************************************************************************************
    '* Directional Index (DI) [plus]
    '************************************************************************************
    <CProperty("DI_PLUS", "OTIndi2009.CDirectionalIndexPlus", "Indicator", , , "H,L,C", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function DirectionalIndexPlus(ByVal nPeriods As Integer) As Single()
        Const strProcName As String = "DirectionalIndexPlus"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Delegates to the array overload with the current symbol's high, low and close series
            ' and the given period.
            afOutput = DirectionalIndexPlus(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the minus overload: indDirectionalIndexPlus gets the same arguments in the same
    ''' order, with the same last-index bound.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DI_PLUS", "OTIndi2009.CDirectionalIndexPlus", "Indicator", , , "H,L,C", enuLongsShorts.Eight)> _
    Public Function DirectionalIndexPlus(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Const strProcName As String = "DirectionalIndexPlus"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            If moIndicators.indDirectionalIndexPlus(0, afHigh.Length - 1, nPeriods, afHigh, afLow, afClose, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ' Failure still returns an array with one zero per afHigh entry, so per-bar use of
                ' the result keeps its length.
                ReDim afOutput(afHigh.Length - 1)
            End If

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '************************************************************************************
    '* Donchian Channel (DC) [upper]
    '************************************************************************************
    <CProperty("DC_UPPER", "OTIndi2009.CDonchianChannels", "Indicator", , , "H,L", enuLongsShorts.None)> _
    <COTLanguageFunctions()> _
    Public Function DonchianChannelUpper(ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()
        Const strProcName As String = "DonchianChannelUpper"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Only high and low are needed; nPeriods and nOffset are forwarded unchanged.
            afOutput = DonchianChannelUpper(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, nOffset)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' indDonchianChannels fills both afUpper and afLower in one call; this overload keeps the
    ''' upper band and drops the lower. Cleaning and the zero fallback apply only to afUpper.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DC_UPPER", "OTIndi2009.CDonchianChannels", "Indicator", , , "H,L", enuLongsShorts.None)> _
   Public Function DonchianChannelUpper(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()
        Const strProcName As String = "DonchianChannelUpper"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single
        ' afUpper and afLower start unassigned and are supplied by indDonchianChannels as its two
        ' outputs.
        Dim afUpper() As Single
        Dim afLower() As Single

        Try

            ' Passes afHigh.Length as the bound, as DPO does, not the last index.
            If moIndicators.indDonchianChannels(0, afHigh.Length, afHigh, afLow, nPeriods, nOffset, afUpper, afLower) Then
                CleanData(afUpper)
            Else
                _SetVBAFailure(True)
                ReDim afUpper(afHigh.Length - 1)
            End If


            ' Array assignment copies the reference, so afOutput is the same array as afUpper.
            afOutput = afUpper

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '************************************************************************************
    '* Donchian Channel (DC) [lower]
    '************************************************************************************
    <CProperty("DC_LOWER", "OTIndi2009.CDonchianChannels", "Indicator", , , "H,L", enuLongsShorts.Two)> _
    <COTLanguageFunctions()> _
    Public Function DonchianChannelLower(ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()
        Const strProcName As String = "DonchianChannelLower"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Uses the same SymbolData high and low series and settings as DonchianChannelUpper,
            ' so both bands come from identical inputs.
            afOutput = DonchianChannelLower(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, nOffset)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Calls the same shared routine as the upper band but keeps afLower; the filled afUpper is
    ''' discarded. Asking for both bands runs the routine twice, once per function.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DC_LOWER", "OTIndi2009.CDonchianChannels", "Indicator", , , "H,L", enuLongsShorts.Two)> _
   Public Function DonchianChannelLower(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer) As Single()
        Const strProcName As String = "DonchianChannelLower"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single
        Dim afUpper() As Single
        Dim afLower() As Single

        Try

            If moIndicators.indDonchianChannels(0, afHigh.Length, afHigh, afLow, nPeriods, nOffset, afUpper, afLower) Then
                CleanData(afLower)
            Else
                _SetVBAFailure(True)
                ' Only the lower band array is replaced by zeros on failure, at afHigh.Length
                ' entries.
                ReDim afLower(afHigh.Length - 1)
            End If


            afOutput = afLower

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '************************************************************************************
    '* Ease Of Movement (EOM)
    '************************************************************************************
    <CProperty("EOM", "OTIndi2009.CEaseofMovement", "Indicator", , , "H,L,V", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function EaseOfMovement(ByVal nPeriods As Integer) As Single()
        Const strProcName As String = "EaseOfMovement"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Uses volume in place of close: high, low and volume go to the array overload.
            afOutput = EaseOfMovement(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrVolume, nPeriods)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The bound, the cleaning and the fallback size all come from afHigh; afLow and afVolume are
    ''' passed through as given.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("EOM", "OTIndi2009.CEaseofMovement", "Indicator", , , "H,L,V", enuLongsShorts.Eight)> _
   Public Function EaseOfMovement(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()
        Const strProcName As String = "EaseOfMovement"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Here the data arrays come before nPeriods, and the bound is the full length rather
            ' than the last index.
            If moIndicators.indEaseOfMovement(0, afHigh.Length, afHigh, afLow, afVolume, nPeriods, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ReDim afOutput(afHigh.Length - 1)
            End If

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '************************************************************************************
    '* Force Index (FORCE)
    '************************************************************************************
    <CProperty("FORCE", "OTIndi2009.CForceIndex", "Indicator", , , "C,V", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function ForceIndex() As Single()
        Const strProcName As String = "ForceIndex"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Takes no settings: the wrapper supplies only close and volume, and the array
            ' overload passes no period to the routine either.
            afOutput = ForceIndex(SymbolData.ArrClose, SymbolData.ArrVolume)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    <CProperty("FORCE", "OTIndi2009.CForceIndex", "Indicator", , , "C,V", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function ForceIndex(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Const strProcName As String = "ForceIndex"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Bound is afClose.Length; the length of afVolume is not consulted here.
            If moIndicators.indForceIndex(0, afClose.Length, afClose, afVolume, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ' afClose sets the fallback length. For example, 60 closes gives 60 zeros.
                ReDim afOutput(afClose.Length - 1)
            End If

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function


    '************************************************************************************
    '* Forecast Oscillator (FOSC)
    '************************************************************************************
    <CProperty("FOSC", "OTIndi2009.CForecastOscillator", "Indicator", , , "C", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
    Public Function ForecastOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const strProcName As String = "ForecastOscillator"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Both period settings are forwarded in order and reach indForecastOscillator ahead of
            ' the data array.
            afOutput = ForecastOscillator(SymbolData.ArrClose, nPeriods1, nPeriods2)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' indForecastOscillator fills two arrays: afTriggR, then afFcst, in argument order. FOSC
    ''' returns the array in the afTriggR slot, and FOSC_TRIGGER returns the one in the afFcst slot.
    ''' Changing which array each overload returns changes what those two names produce.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("FOSC", "OTIndi2009.CForecastOscillator", "Indicator", , , "C", enuLongsShorts.Eight)> _
   Public Function ForecastOscillator(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const strProcName As String = "ForecastOscillator"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single
        ' afFcst and afTriggR are both outputs of a single routine call; only one of them is
        ' returned.
        Dim afFcst() As Single
        Dim afTriggR() As Single

        Try

            ' Bound is afData.Length - 1, as in the directional-index calls rather than DPO.
            If moIndicators.indForecastOscillator(0, afData.Length - 1, nPeriods1, nPeriods2, afData, afTriggR, afFcst) Then
                CleanData(afTriggR)
            Else
                _SetVBAFailure(True)
                ReDim afTriggR(afData.Length - 1)
            End If


            afOutput = afTriggR

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    <CProperty("FOSC_TRIGGER", "OTIndi2009.CForecastOscillator", "Indicator", , , "C", enuLongsShorts.Three)> _
    <COTLanguageFunctions()> _
    Public Function ForecastOscillatorTrigger(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const strProcName As String = "ForecastOscillatorTrigger"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Delegates with the close series; the array overload runs the same routine as FOSC.
            afOutput = ForecastOscillatorTrigger(SymbolData.ArrClose, nPeriods1, nPeriods2)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Runs the full forecast routine again and keeps its afFcst output; the afTriggR filled by
    ''' this call is discarded.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("FOSC_TRIGGER", "OTIndi2009.CForecastOscillator", "Indicator", , , "C", enuLongsShorts.Three)> _
   Public Function ForecastOscillatorTrigger(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Const strProcName As String = "ForecastOscillatorTrigger"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single
        Dim afFcst() As Single
        Dim afTriggR() As Single

        Try

            If moIndicators.indForecastOscillator(0, afData.Length - 1, nPeriods1, nPeriods2, afData, afTriggR, afFcst) Then
                ' Only afFcst is cleaned, and on failure only afFcst is rebuilt as afData.Length
                ' zeros.
                CleanData(afFcst)
            Else
                _SetVBAFailure(True)
                ReDim afFcst(afData.Length - 1)
            End If


            afOutput = afFcst

            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '***********************************************************************************
    '* Gap Counter
    '***********************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("GAP", "", "Indicator", "50,2,3,14", , "O,H,L,C", enuLongsShorts.Eight)> _
   Public Function GapCounter(ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Const strProcName As String = "GapCounter"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Forwards open, high, low and close, plus all four settings, unchanged to the array
            ' overload.
            afOutput = GapCounter(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fValue, enuUnits, nATRPeriods)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' The GAP, GAP_DOWN and GAP_UP paths differ only in the bUp and bDn pair handed to
    ''' indGapCounter. Everything else, including the bound and the fallback, is shared.
    ''' </summary>
    <COTLanguageFunctions()> _
   <CProperty("GAP", "", "Indicator", "50,2,3,14", , "O,H,L,C", enuLongsShorts.Eight)> _
   Public Function GapCounter(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
               ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fValue As Single, _
               ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Const strProcName As String = "GapCounter"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try
            ' Both flags True is the combination used for GAP. They are locals, so every call
            ' starts from these fixed values.
            Dim bUp As Boolean = True
            Dim bDn As Boolean = True

            ' Bound is afOpen.Length, and the flags follow nATRPeriods in the argument list.
            If moIndicators.indGapCounter(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, _
                                            nATRPeriods, bUp, bDn, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ' Fallback sized by afOpen. For example, 500 bars gives indices 0 to 499, all
                ' zero.
                ReDim afOutput(afOpen.Length - 1)
            End If


            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '***********************************************************************************
    '* Gap Counter - down
    '***********************************************************************************
    <CProperty("GAP_DOWN", "", "Indicator", "50,2,3,14", , "O,H,L,C", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
   Public Function GapCounterDown(ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Const strProcName As String = "GapCounterDown"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Same forwarding as the GapCounter wrapper; only the overload called differs.
            afOutput = GapCounterDown(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fValue, enuUnits, nATRPeriods)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' Identical to the GapCounter array overload except for the flag pair.
    ''' </summary>
    <CProperty("GAP_DOWN", "", "Indicator", "50,2,3,14", , "O,H,L,C", enuLongsShorts.Eight)> _
  <COTLanguageFunctions()> _
  Public Function GapCounterDown(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
              ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fValue As Single, _
              ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Const strProcName As String = "GapCounterDown"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try
            ' bUp False with bDn True is what separates GAP_DOWN from GAP.
            Dim bUp As Boolean = False
            Dim bDn As Boolean = True

            ' Same bound and argument order as GapCounter, so a length change there must be made
            ' here too.
            If moIndicators.indGapCounter(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, _
                                            nATRPeriods, bUp, bDn, afOutput) Then
                CleanData(afOutput)
            Else
                _SetVBAFailure(True)
                ReDim afOutput(afOpen.Length - 1)
            End If


            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

    '***********************************************************************************
    '* Gap Counter - up
    '***********************************************************************************
    <CProperty("GAP_UP", "", "Indicator", "50,2,3,14", , "O,H,L,C", enuLongsShorts.Eight)> _
    <COTLanguageFunctions()> _
   Public Function GapCounterUp(ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer) As Single()
        Const strProcName As String = "GapCounterUp"
        Dim strAPIInfo As String = String.Empty
        Dim afOutput() As Single

        Try

            ' Forwards to the array overload of GapCounterUp with the same four settings as the
            ' other gap wrappers.
            afOutput = GapCounterUp(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fValue, enuUnits, nATRPeriods)
            Return afOutput

        Catch oException As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strAPIInfo)
            LogError(oException, Err.Number, Err.Description, oException.StackTrace & vbNewLine & vbNewLine & _
                                  "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strAPIInfo, False)
        End Try
    End Function

#End Region

#End Region

End Module
