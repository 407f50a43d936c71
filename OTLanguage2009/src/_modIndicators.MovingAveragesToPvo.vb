Option Explicit On
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

#Region "Retained OTLanguage2007 _modIndicators Code/Declarations:"


#End Region

#Region "Code and Routines:"

#Region "Moving Average Adaptive (AMA)"

    ''' <summary>
    ''' Efficiency Ratio adaptive moving average. 
    ''' The idea behind this indicator is to remove noisy environment from the market
    ''' and keep a clear line, at the same time following price movements very rapidly.
    ''' </summary>
    ''' <param name="nFastPeriods">Periods used for smoothing fast</param>
    ''' <param name="nSlowPeriods">Periods used for smoothing slow</param>
    ''' <param name="nEffPeriods">Periods used for calculating Efficiency Ratio</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks>By Perry Kaufman, in the New Technical Trader Book</remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("AMA", "", "Indicator", "14, 14, 14", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageAdaptive(ByVal afData() As Single, _
                        ByVal nFastPeriods As Integer, _
                        ByVal nSlowPeriods As Integer, _
                        ByVal nEffPeriods As Integer _
                    ) As Single()
        ' Declared outside the Try so that both the Catch filter and the Catch body can use it.
        ' Variables declared inside a Try block are not visible in its Catch.
        Dim errMessage As String = String.Empty
        ' The Catch below has a When filter. The filter is evaluated before the stack unwinds, so
        ' Marshal.GetExceptionPointers is read while the exception is still being dispatched.
        Try
            ' Left unallocated. On success the result is whatever the library call leaves in this
            ' argument; on failure it is the zero-filled array from the ReDim.
            Dim afRtn() As Single
            ' The parentheses turn the length into an expression, so it is passed by value however
            ' the parameter is declared. If afData is Nothing, reading .Length throws before the
            ' library is reached.
            If moIndicators.indMovingAverageAdaptive(0, (afData.Length), _
                                                     afData, nFastPeriods, nSlowPeriods, _
                                                     nEffPeriods, afRtn) = True Then
                ' CleanData runs only on a successful result; the zero-filled fallback skips it.
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                ' The failure is flagged to the host, but this path still returns an array and
                ' never Nothing.
                _SetVBAFailure(True)
                ' ReDim to Length - 1 gives one zero per input bar. For example, 250 bars gives
                ' indices 0 to 249, all 0. An empty input gives ReDim afRtn(-1), which is a
                ' zero-length array.
                ReDim afRtn(afData.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ' This runs only when FilterNativeException returns True; otherwise the exception
            ' passes up to the caller. After logging there is no Return, so the function ends and
            ' the caller receives Nothing instead of an array.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Envelope Lower (ENV_LOWER)"

    ''' <summary>
    ''' Return the "Lower" series for the current symbol Moving Average Envelope.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods (bars) to average</param>
    ''' <param name="nOffset">Offset from the current bar in indicator array.</param>
    ''' <param name="fPctAbove">Percentage that defines the moving average.</param>
    ''' <param name="fPctBelow">Percentage that defines the moving average.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("ENV_LOWER", "", "Indicator", "9,1,1,0", "", "H,L", Editor.CProperty.enuLongsShorts.Short), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageEnvelopeLower(ByVal nPeriods As Integer, _
                            ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Applies the array overload to the current symbol's High and Low series. If that
            ' overload catches and logs, it returns Nothing, and this wrapper passes Nothing on.
            Return MovingAverageEnvelopeLower(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, nOffset, fPctAbove, fPctBelow)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Return the "Lower" series of the Moving Average Envelope.
    ''' </summary>
    ''' <param name="afHigh">Array of High Prices.</param>
    ''' <param name="afLow">Array of Low Prices.</param>
    ''' <param name="nPeriods">Number of periods (bars) to average.</param>
    ''' <param name="nOffset">Offset from the current bar in indicator array.</param>
    ''' <param name="fPctAbove">Percentage that defines the moving average.</param>
    ''' <param name="fPctBelow">Percentage that defines the moving average.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("ENV_LOWER", "", "Indicator", "9,1,1,0", "", "H,L", Editor.CProperty.enuLongsShorts.Short), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageEnvelopeLower(ByVal afHigh() As Single, ByVal afLow() As Single, _
                            ByVal nPeriods As Integer, _
                            ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) As Single()
        ' Kept outside the Try so the filter and the Catch body can share it.
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            Dim afUpper() As Single
            ' Both envelope bands come back through the last two arguments. This overload returns
            ' the second one, held in the local named afUpper, and drops afRtn. Only afHigh's
            ' length is passed as the bar count.
            If moIndicators.indMovingAverageEnvelope(0, (afHigh.Length), _
                                                     afHigh, afLow, nPeriods, nOffset, fPctAbove, fPctBelow, afRtn, afUpper) = True Then
                ' Only the array that is returned goes through CleanData; afRtn is left as the
                ' call produced it.
                OTIndi2009.CIndicatorLib.CleanData(afUpper)
            Else
                _SetVBAFailure(True)
                ' The zero-filled fallback is sized from afHigh, the same length that was passed
                ' as the bar count.
                ReDim afUpper(afHigh.Length - 1)
            End If
            Return afUpper
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Envelope Upper (ENV_UPPER)"

    ''' <summary>
    ''' Return the "upper" series of the Moving Average Envelope.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods (bars) to average.</param>
    ''' <param name="nOffset">Offset from the current bar in indicator array.</param>
    ''' <param name="fPctAbove">Percentage that defines the moving average.</param>
    ''' <param name="fPctBelow">Percentage that defines the moving average.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("ENV_UPPER", "", "Indicator", "9,1,1,0", "", "H,L", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageEnvelopeUpper(ByVal nPeriods As Integer, _
                            ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Applies the array overload to the current symbol's High and Low series. Exceptions
            ' that the inner filter declines are tested again by this Catch filter before they
            ' leave the module.
            Return MovingAverageEnvelopeUpper(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, nOffset, fPctAbove, fPctBelow)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Return the "Upper" series of the Moving Average Envelope.
    ''' </summary>
    ''' <param name="afHigh">Array of High Prices.</param>
    ''' <param name="afLow">Array of Low Prices.</param>
    ''' <param name="nPeriods">Number of periods (bars) to average.</param>
    ''' <param name="nOffset">Offset from the current bar in indicator array.</param>
    ''' <param name="fPctAbove">Percentage that defines the moving average.</param>
    ''' <param name="fPctBelow">Percentage that defines the moving average.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("ENV_UPPER", "", "Indicator", "9,1,1,0", "", "H,L", Editor.CProperty.enuLongsShorts.Long), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageEnvelopeUpper(ByVal afHigh() As Single, ByVal afLow() As Single, _
                            ByVal nPeriods As Integer, _
                            ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            Dim afLower() As Single
            ' This overload returns the first of the two band outputs, afRtn. The second, held in
            ' afLower, is dropped, so Lower and Upper each make their own full envelope call.
            If moIndicators.indMovingAverageEnvelope(0, (afHigh.Length), _
                                                     afHigh, afLow, nPeriods, nOffset, fPctAbove, fPctBelow, afRtn, afLower) = True Then
                ' Only afRtn is cleaned, since afLower is never returned.
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' On failure the zero-filled result is sized from afHigh, so its length matches
                ' what a successful call would cover.
                ReDim afRtn(afHigh.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Exponential (EMA)"

    ''' <summary>
    ''' The Exponential Moving Average (EMA) uses percentages to smooth the average
    ''' and to give more weight to the most recent prices.
    ''' The most recent prices have the most influence on the average, and older prices are percentagely 
    ''' less influential on the average, with no point in time where any one trade 
    ''' price gets 0% weight in the moving average.
    ''' </summary>
    ''' <param name="nPeriods">Periods (bars) to use for smoothing</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("EMA", "OTIndi2009.CExpMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageExponential(ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Uses the current symbol's Close series. A Nothing result from the inner overload is
            ' returned unchanged.
            Return MovingAverageExponential(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' The Exponential Moving Average (EMA) uses percentages to smooth the average
    ''' and to give more weight to the most recent prices.
    ''' The most recent prices have the most influence on the average, and older prices are percentagely 
    ''' less influential on the average, with no point in time where any one trade 
    ''' price gets 0% weight in the moving average.
    ''' </summary>
    ''' <param name="afData">Data to be smoothed</param>
    ''' <param name="nPeriods">Periods (bars) to use for smoothing</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("EMA", "OTIndi2009.CExpMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageExponential(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' The bar count comes from afData, and nPeriods is passed through without any range
            ' check here.
            If moIndicators.indExpMovAvg(0, (afData.Length), _
                                         afData, nPeriods, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' Same length as the input, all zeros, so indexes that a script computes from the
                ' bar count stay in range.
                ReDim afRtn(afData.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ' Reached only when the filter accepts the exception. Control then falls through to
            ' End Function, which returns Nothing.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Simple (SMA)"

    ''' <summary>
    ''' The Simple Moving Average is also know as the Moving Average or MA.
    ''' Moving averages are used both to smooth data in order to identify the underlying
    ''' trend and to identify potential support / resistance levels.  
    ''' </summary>
    ''' <param name="nPeriods">Periods (bars) to use for smoothing</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("SMA", "OTIndi2009.CSimpleMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageSimple(ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Applies the array overload to Close prices. Exceptions the inner filter declines
            ' come back to this filter as well.
            Return MovingAverageSimple(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' The Simple Moving Average is also know as the Moving Average or MA.
    ''' Moving averages are used both to smooth data in order to identify the underlying
    ''' trend and to identify potential support / resistance levels.  
    ''' </summary>
    ''' <param name="afData">Data to be smoothed</param>
    ''' <param name="nPeriods">Periods (bars) to use for smoothing</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("SMA", "OTIndi2009.CSimpleMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageSimple(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' nPeriods reaches the library as given, and the count is afData's length.
            If moIndicators.indSimpleMovAvg(0, (afData.Length), _
                                         afData, nPeriods, afRtn) = True Then
                ' Only the library's own output is cleaned.
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' An empty input gives ReDim afRtn(-1), which produces a zero-length array.
                ReDim afRtn(afData.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Triangular (TMA)"

    ''' <summary>
    ''' <para>
    ''' The Simple Moving Average of an MA's values. The second moving average
    ''' is not plotted on the chart.
    ''' </para>
    ''' <para>
    ''' The Simple Moving Average is also know as the Moving Average or MA.
    ''' Moving averages are used both to smooth data in order to identify the underlying
    ''' trend and to identify potential support / resistance levels.  
    ''' </para>
    ''' </summary>
    ''' <param name="nPeriods">Periods (bars) to use for smoothing</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("TMA", "OTIndi2009.CTriangularMovingAverage", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageTriangular(ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Applies the array overload to Close prices.
            Return MovingAverageTriangular(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' <para>
    ''' The Simple Moving Average of an MA's values. The second moving average
    ''' is not plotted on the chart. 
    ''' </para>
    ''' <para>
    ''' The Simple Moving Average is also know as the Moving Average or MA.
    ''' Moving averages are used both to smooth data in order to identify the underlying
    ''' trend and to identify potential support / resistance levels.  
    ''' </para>
    ''' </summary>
    ''' <param name="afData">Data to be smoothed</param>
    ''' <param name="nPeriods">Periods (bars) to use for smoothing</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("TMA", "OTIndi2009.CTriangularMovingAverage", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageTriangular(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' nPeriods is the only smoothing argument. The double averaging described above
            ' happens inside the library call, not in this module.
            If moIndicators.indTriangularMovingAverage(0, (afData.Length), _
                                         afData, nPeriods, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' Each bar of the fallback is 0, whatever the input values were.
                ReDim afRtn(afData.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Weighted (WMA)"

    ''' <summary>
    ''' Weighted Moving Average - The weighted moving average gives more
    ''' weight to the most recent prices. This weighting makes the weighted average
    ''' react faster to price fluctuations.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("WMA", "OTIndi2009.CWeightedMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageWeighted(ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Applies the array overload to Close prices.
            Return MovingAverageWeighted(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Weighted Moving Average - The weighted moving average gives more
    ''' weight to the most recent prices. This weighting makes the weighted average
    ''' react faster to price fluctuations.
    ''' </summary>
    ''' <param name="afData">Data Array</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("WMA", "OTIndi2009.CWeightedMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageWeighted(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' Parenthesised so that the length is passed by value. A Nothing afData throws on
            ' .Length first.
            If moIndicators.indWeightedMovAvg(0, (afData.Length), _
                                         afData, nPeriods, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' A failed call still yields one element per input bar.
                ReDim afRtn(afData.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Moving Average Zero Lag Exponential (ZMA)"

    ''' <summary>
    ''' Moving average designed to reduce inherent lag in EMA calculation.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks>By John Ehlers, Rocket Science for Traders (see Figure 15.2)</remarks>
    ''' <exclude />
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("ZMA", "OTIndi2009.CZeroLagExpMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageZeroLagExponential(ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Applies the array overload to Close prices.
            Return MovingAverageZeroLagExponential(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Moving average designed to reduce inherent lag in EMA calculation.
    ''' </summary>
    ''' <param name="afData">Data Array</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks>By John Ehlers, Rocket Science for Traders (see Figure 15.2)</remarks>
    ''' <exclude />
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("ZMA", "OTIndi2009.CZeroLagExpMovAvg", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function MovingAverageZeroLagExponential(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' Same pattern as the other averages: the count comes from afData and nPeriods is
            ' passed through unchanged.
            If moIndicators.indZeroLagExponentialMovingAverage(0, (afData.Length), _
                                         afData, nPeriods, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' Zero-filled with the input's length; CleanData is not applied on this path.
                ReDim afRtn(afData.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Negative Volume Index (NVI)"

    ''' <summary>
    ''' Sums the negative of volume from day to day, depending on 
    ''' whether closing price was up or down from the previous close.
    ''' </summary>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("NVI", "OTIndi2009.CNegVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function NegativeVolumeIndex() As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Uses the current symbol's Close and Volume series, in that order, matching the array
            ' overload's parameters.
            Return NegativeVolumeIndex(SymbolData.ArrClose, SymbolData.ArrVolume)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Sums the negative of volume from day to day, depending on 
    ''' whether closing price was up or down from the previous close.
    ''' </summary>
    ''' <param name="afClose">Array of Close Prices.</param>
    ''' <param name="afVolume">Array of Volume.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("NVI", "OTIndi2009.CNegVolIndex", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function NegativeVolumeIndex(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' Only afClose's length is passed as the bar count; afVolume goes in alongside it.
            If moIndicators.indNegVolumeIndex(0, (afClose.Length), _
                                         afClose, afVolume, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' The fallback length follows afClose, not afVolume.
                ReDim afRtn(afClose.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "On-Balance Volume (OBV)"

    ''' <summary>
    ''' UNSMOOTHED Moving average of Volume into and out of a security.
    ''' On-Balance Volume measures buying and selling pressure as a
    ''' cumulative indicator that adds volume on up days and subtracts volume
    ''' on down days.
    ''' </summary>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("OBV", "OTIndi2009.COnBalanceVolume", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function OnBalanceVolume() As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Uses Close then Volume, the same order as the array overload's parameters.
            Return OnBalanceVolume(SymbolData.ArrClose, SymbolData.ArrVolume)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' UNSMOOTHED Moving average of Volume into and out of a security.
    ''' On-Balance Volume measures buying and selling pressure as a
    ''' cumulative indicator that adds volume on up days and subtracts volume
    ''' on down days.
    ''' </summary>
    ''' <param name="afClose">Array of Close Prices.</param>
    ''' <param name="afVolume">Array of Volume.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("OBV", "OTIndi2009.COnBalanceVolume", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function OnBalanceVolume(ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' The bar count is taken from afClose only.
            If moIndicators.indOnBalanceVol(0, (afClose.Length), _
                                            afClose, afVolume, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afClose, the same array whose length was passed.
                ReDim afRtn(afClose.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Parabolic SAR (SAR)"

    ''' <summary>
    ''' Momentum indicator for starting and suggesting reversal points with follow-
    ''' up price movement. 
    ''' </summary>
    ''' <param name="fSARStep">Step value for Parabolic SAR, usually .02.</param>
    ''' <param name="fSARMax">Max value for Parabolic SAR, usually .2</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("SAR", "OTIndi2009.CParabolicSAR", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function ParabolicSAR(ByVal fSARStep As Single, ByVal fSARMax As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Passes High, Low and Close of the current symbol, together with the step and maximum
            ' as given.
            Return ParabolicSAR(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, fSARStep, fSARMax)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Momentum indicator for starting and suggesting reversal points with follow-
    ''' up price movement. 
    ''' </summary>
    ''' <param name="afHigh">Array of High Prices.</param>
    ''' <param name="afLow">Array of Low Prices.</param>
    ''' <param name="afClose">Array of Close Prices.</param>
    ''' <param name="fSARStep">Step value for Parabolic SAR, usually .02.</param>
    ''' <param name="fSARMax">Max value for Parabolic SAR, usually .2</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("SAR", "OTIndi2009.CParabolicSAR", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function ParabolicSAR(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal fSARStep As Single, ByVal fSARMax As Single) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' The bar count is afHigh's length. fSARStep and fSARMax reach the library without any
            ' range check here.
            If moIndicators.indParabolicSAR(0, (afHigh.Length), _
                                            afHigh, afLow, afClose, fSARStep, fSARMax, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afHigh, matching the count that was passed.
                ReDim afRtn(afHigh.Length - 1)
            End If
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#Region "Percentage Volume Oscillator (PCTVOL)"

    ''' <summary>
    ''' Percentage Volume Oscillator
    ''' </summary>
    ''' <param name="nPeriods1">Num of Periods of short EMA.</param>
    ''' <param name="nPeriods2">Num of Periods of long EMA.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("PCTVOL", "OTIndi2009.CPercVolOscillator", "Indicator", "", "", "V", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function PercentageVolumeOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            ' Runs on the current symbol's Volume series only.
            Return PercentageVolumeOscillator(SymbolData.ArrVolume, nPeriods1, nPeriods2)
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

    ''' <summary>
    ''' Percentage Volume Oscillator
    ''' </summary>
    ''' <param name="afVolume">Array of Volume.</param>
    ''' <param name="nPeriods1">Num of Periods of short EMA.</param>
    ''' <param name="nPeriods2">Num of Periods of long EMA.</param>
    ''' <returns>Array of data values</returns>
    ''' <remarks></remarks>
    ''' 
#If Not Debug Then
    ''' <exclude />
    <Editor.CProperty("PCTVOL", "OTIndi2009.CPercVolOscillator", "Indicator", "", "", "V", Editor.CProperty.enuLongsShorts.Both), Editor.COTLanguageFunctions()> _
#End If
    Public Function PercentageVolumeOscillator(ByVal afVolume() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim errMessage As String = String.Empty
        Try
            Dim afRtn() As Single
            ' Both period arguments are passed as given, in short-then-long order; no comparison
            ' between them is made here.
            If moIndicators.indPercentageVolumeOscillator(0, (afVolume.Length), _
                                         afVolume, nPeriods1, nPeriods2, afRtn) = True Then
                OTIndi2009.CIndicatorLib.CleanData(afRtn)
            Else
                _SetVBAFailure(True)
                ' The fallback is sized from afVolume, the only input series.
                ReDim afRtn(afVolume.Length - 1)
            End If
            ' Either the cleaned library result or a zero-filled array of the same length.
            Return afRtn
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), errMessage)
            ' Logs and then reaches End Function, so a filtered exception leaves the caller with
            ' Nothing.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & errMessage, False)
        End Try
    End Function

#End Region

#End Region

End Module
