Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia
Imports Editor

Partial Public Module _modIndicators

    '<comment>
    ' Gap Up Counter
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("GAP_UP", "", "Indicator", "50,2,3,14", "", "O,H,L,C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    <COTLanguageFunctions()> _
    Public Function GapCounterUp(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As ObroVia.enuPriceUnit, ByVal nATRPeriods As Integer) As Single()

        Dim fData() As Single
        ' sStackTrace is declared outside the Try so that the exception filter and the Catch
        ' handler see the same variable.
        Dim sStackTrace As String = String.Empty
        Try
            ' These two flags start as True and False on every call, so no gap state carries over
            ' from one script call to the next.
            Dim bFirstCall As Boolean = True
            Dim bHasGap As Boolean = False

            ' The bar count comes from afOpen alone, so afHigh, afLow and afClose must hold at
            ' least as many bars. A start index of 0 computes from the first bar.
            If (moIndicators.indGapCounter(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, nATRPeriods, bFirstCall, bHasGap, fData)) Then
                ' Only a successful native call sends its output through CleanData. The failure
                ' branch returns a new array instead.
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                ' On failure the script is flagged through _SetVBAFailure, yet it still gets an
                ' array one element per input bar, so indexing by bar stays valid. For 250 bars it
                ' returns 250 zeros, and for an empty input ReDim to -1 gives an empty array.
                _SetVBAFailure(True)
                ' ReDim without Preserve builds a new zero-filled array, so whatever fData held
                ' after the failed call is dropped.
                ReDim fData(afOpen.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            ' The When filter runs before the stack unwinds, which is why the exception pointers
            ' can still be read there. An exception the filter rejects is not caught here and goes
            ' on to the caller. After logging, the function reaches End Function with no Return,
            ' so it yields Nothing rather than the zero-filled array of the failure branch.
            ' Callers must handle both results.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function

    '<comment>
    ' Highest High
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("HHV", "OTIndi2009.CHighestHigh", "Indicator", "", "", "H", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function HighestHigh(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' This overload reads the loaded symbol's high series. The array overload has its own
            ' handler, so only exceptions that escape it, or that arise while reading SymbolData,
            ' reach this one.
            Return HighestHigh(SymbolData.ArrHigh, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Highest High
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("HHV", "OTIndi2009.CHighestHigh", "Indicator", "", "", "H", CProperty.enuLongsShorts.lsCharacterWidth)> _
    <COTLanguageFunctions()> _
    Public Function HighestHigh(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' A Nothing array throws at .Length before the native call is made. An empty array
            ' passes a count of 0.
            If (moIndicators.indHighestHigh(0, afData.Length, afData, nPeriods, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ' The fallback length matches afData, so the result lines up bar for bar with the
                ' input series.
                ReDim fData(afData.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Inertia
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("INERTIA", "OTIndi2009.CInertia", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function Inertia(ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' High and low come from the same loaded symbol, so both series share one bar count.
            Return Inertia(SymbolData.ArrHigh, SymbolData.ArrLow, nRVIPeriods, nStdDevs, nMovAvgPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Inertia
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("INERTIA", "OTIndi2009.CInertia", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function Inertia(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer) As Single()

        Dim fData() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' Only afHigh's length is passed as the bar count, so afLow must hold at least as many
            ' bars.
            If (moIndicators.indInertia(0, afHigh.Length, afHigh, afLow, nRVIPeriods, nStdDevs, nMovAvgPeriods, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ' The failure array is sized from afHigh, the same series that set the bar count
                ' above.
                ReDim fData(afHigh.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Keltner Channel Lower
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("KLT_LOWER", "OTIndi2009.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.lsCharacterLong)> _
    Public Function KeltnerChannelLower(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' The lower band uses the same high, low and close series as KeltnerChannelUpper, so
            ' both bands cover the same bars.
            Return KeltnerChannelLower(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Keltner Channel
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("KLT_LOWER", "OTIndi2009.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.lsCharacterLong)> _
    <COTLanguageFunctions()> _
    Public Function KeltnerChannelLower(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        
        Dim fLower(), fBlank() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' indKeltnerChannel fills both bands in one call, upper in the first output and lower
            ' in the second, as KeltnerChannelUpper mirrors. fBlank takes the upper band here and
            ' is thrown away, so swapping the two arguments returns the wrong band.
            If (moIndicators.indKeltnerChannel(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, fBlank, fLower)) Then
                OTIndi2009.CIndicatorLib.CleanData(fLower)
            Else
                _SetVBAFailure(True)
                ' The zero-filled fallback is sized from afHigh, the series whose length was
                ' passed as the bar count.
                ReDim fLower(afHigh.Length - 1)
            End If

            Return fLower

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Keltner Channel Upper
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("KLT_UPPER", "OTIndi2009.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.lsCharacterBackLeft)> _
    <COTLanguageFunctions()> _
    Public Function KeltnerChannelUpper(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' The script passes only a period count. The price series are always those of the
            ' loaded symbol.
            Return KeltnerChannelUpper(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Keltner Channel
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("KLT_UPPER", "OTIndi2009.CKeltnerChannel", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.lsCharacterBackLeft)> _
    Public Function KeltnerChannelUpper(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        
        Dim fUpper(), fBlank() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' This is the same native call as KeltnerChannelLower with the outputs reversed.
            ' fBlank takes the lower band and is thrown away.
            If (moIndicators.indKeltnerChannel(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, fUpper, fBlank)) Then
                OTIndi2009.CIndicatorLib.CleanData(fUpper)
            Else
                _SetVBAFailure(True)
                ReDim fUpper(afHigh.Length - 1)
            End If

            Return fUpper

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Klinger Oscillator (KVO)
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("KVO", "OTIndi2009.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.lsCharacterWidth)> _
    <COTLanguageFunctions()> _
    Public Function KlingerOscillator(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' Volume is taken from the same loaded symbol as the prices, so all four series share
            ' one bar count.
            Return KlingerOscillator(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Klinger Oscillator (KVO)
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("KVO", "OTIndi2009.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.lsCharacterWidth)> _
    <COTLanguageFunctions()> _
    Public Function KlingerOscillator(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single, fBlank() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' Unlike the other wrappers, the second argument is the last bar index, afClose.Length
            ' - 1, not the count, and nPeriods comes before the series. For 100 bars that is 99.
            ' The oscillator fills the first output, and the trigger in fBlank is thrown away.
            If (moIndicators.indKlingerOscillator(0, afClose.Length - 1, nPeriods, afHigh, afLow, afClose, afVolume, fData, fBlank)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afClose.Length, not from the index passed above, so
                ' 100 bars still give 100 zeros.
                ReDim fData(afClose.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Klinger Oscillator (KVO) Trigger
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("KVO_TRIGGER", "OTIndi2009.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.lsCharacterBL2BR)> _
    <COTLanguageFunctions()> _
    Public Function KlingerOscillatorTrigger(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' This passes the same four series as KlingerOscillator, so the oscillator and its
            ' trigger line up bar for bar.
            Return KlingerOscillatorTrigger(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Klinger Oscillator (KVO) Trigger
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("KVO_TRIGGER", "OTIndi2009.CKlingerOscillator", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.lsCharacterBL2BR)> _
    Public Function KlingerOscillatorTrigger(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single, fBlank() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' This is the same native call as KlingerOscillator with the output slots swapped. The
            ' trigger lands in fData, and the oscillator goes into fBlank and is dropped.
            If (moIndicators.indKlingerOscillator(0, afClose.Length - 1, nPeriods, afHigh, afLow, afClose, afVolume, fBlank, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afClose.Length, which is one more than the last index
                ' passed to the native call.
                ReDim fData(afClose.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The linear regression curve, also called a trend line, is a computed curve that predicts
    ' the movement of prices based upon the assumption that they will rise or fall at a
    ' constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG", "OTIndi2009.CLinearRegressionCurve", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionCurve(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' The curve is computed on the close series only.
            Return LinearRegressionCurve(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The linear regression curve, also called a trend line, is a computed curve that predicts
    ' the movement of prices based upon the assumption that they will rise or fall at a
    ' constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG", "OTIndi2009.CLinearRegressionCurve", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionCurve(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' The whole series is passed, starting at bar 0, with its full length as the count.
            If (moIndicators.indLinearRegressionCurve(0, afData.Length, afData, nPeriods, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ReDim fData(afData.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The linear regression curve, also called a trend line, is a computed curve that predicts
    ' the movement of prices based upon the assumption that they will rise or fall at a
    ' constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG_LINE", "OTIndi2009.CLinearRegressionLine", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionLine(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' The line is computed on the close series only, the same input as the curve.
            Return LinearRegressionLine(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The linear regression curve, also called a trend line, is a computed curve that predicts
    ' the movement of prices based upon the assumption that they will rise or fall at a
    ' constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG_LINE", "OTIndi2009.CLinearRegressionLine", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionLine(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' The line has its own native routine, separate from the curve, though its inputs and
            ' failure handling match the curve's.
            If (moIndicators.indLinearRegressionLine(0, afData.Length, afData, nPeriods, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ReDim fData(afData.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The slope is derived from the linear regression curve, also called a trend line, is a computed
    ' curve that predicts the movement of prices based upon the assumption that they will rise or
    ' fall at a constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG_SLOPE", "OTIndi2009.CLinearRegressionSlope", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionSlope(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' The slope is computed on the close series only.
            Return LinearRegressionSlope(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The slope is derived from the linear regression curve, also called a trend line, is a computed
    ' curve that predicts the movement of prices based upon the assumption that they will rise or
    ' fall at a constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("LNREG_SLOPE", "OTIndi2009.CLinearRegressionSlope", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    <COTLanguageFunctions()> _
    Public Function LinearRegressionSlope(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single, fBlank() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' Here nPeriods comes before afData, unlike the curve and line calls. The slope fills
            ' the first output, and the second output in fBlank is thrown away.
            If (moIndicators.indLinearRegressionSlope(0, afData.Length, nPeriods, afData, fData, fBlank)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ' As elsewhere, failure yields one zero per input bar rather than Nothing.
                ReDim fData(afData.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The slope is derived from the linear regression curve, also called a trend line, is a computed
    ' curve that predicts the movement of prices based upon the assumption that they will rise or
    ' fall at a constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG_HIST", "OTIndi2009.CLinearRegressionSlopeHist", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionSlopeHistogram(ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' Both moving-average periods are passed through in the order the script gives them.
            Return LinearRegressionSlopeHistogram(SymbolData.ArrClose, nPeriods, nMAPeriods1, nMAPeriods2)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' The slope is derived from the linear regression curve, also called a trend line, is a computed
    ' curve that predicts the movement of prices based upon the assumption that they will rise or
    ' fall at a constant rate during the specified time period.  The linear fit chosen is the one
    ' which minimizes the error even if the fit passes through none of the data points.
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LNREG_HIST", "OTIndi2009.CLinearRegressionSlopeHist", "Indicator", "", "", "C", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LinearRegressionSlopeHistogram(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer) As Single()

        Dim fData() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' The histogram takes the regression period and then two moving-average periods, in
            ' that order. Swapping nMAPeriods1 and nMAPeriods2 changes the result.
            If (moIndicators.indLinearRegressionSlopeHistogram(0, afData.Length, afData, nPeriods, nMAPeriods1, nMAPeriods2, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ReDim fData(afData.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Lowest Low
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <CProperty("LLV", "OTIndi2009.CLowestLow", "Indicator", "", "", "L", CProperty.enuLongsShorts.lsCharacterWidth)> _
    <COTLanguageFunctions()> _
    Public Function LowestLow(ByVal nPeriods As Integer) As Single()

        Dim sStackTrace As String = String.Empty
        Try
            ' This overload reads the loaded symbol's low series.
            Return LowestLow(SymbolData.ArrLow, nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
    '<comment>
    ' Lowest Low
    '
    ' Returns:
    '
    '   Single Values
    ' </comment>
    <COTLanguageFunctions()> _
    <CProperty("LLV", "OTIndi2009.CLowestLow", "Indicator", "", "", "L", CProperty.enuLongsShorts.lsCharacterWidth)> _
    Public Function LowestLow(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Dim fData() As Single
        Dim sStackTrace As String = String.Empty
        Try
            ' This follows the same pattern as HighestHigh: start at bar 0, the whole series as
            ' the count, and one output array.
            If (moIndicators.indLowestLow(0, afData.Length, afData, nPeriods, fData)) Then
                OTIndi2009.CIndicatorLib.CleanData(fData)
            Else
                _SetVBAFailure(True)
                ' The failure array matches afData in length, so a failed call still returns one
                ' zero per bar.
                ReDim fData(afData.Length - 1)
            End If

            Return fData

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace _
                     & vbCrLf _
                     & vbCrLf _
                     & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf _
                     & sStackTrace, False)

        End Try

    End Function
    
End Module
