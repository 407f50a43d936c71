' Exposes indicator functions to the script language, mostly in pairs of overloads. One overload
' reads the current symbol's price arrays from SymbolData and passes them to the other. The other
' overload takes explicit arrays and calls a moIndicators routine, which fills a result array and
' reports success as a Boolean. On success the array goes through CIndicatorLib.CleanData before
' it is returned; on failure _SetVBAFailure(True) is raised and a zero-filled array as long as the
' input is returned, so callers still get one value per bar. Each method wraps its body in a Try
' whose exception filter gathers native stack text for LogError.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTIndi2009
Imports BradaTia
Imports OTEditor2009

Partial Public Module _modIndicators

    ''' <summary>
    ''' Runs MACD over the current symbol's closing prices by handing them to the array overload
    ''' below, where all computation and failure handling take place.
    ''' </summary>
    <Editor.CProperty("MACD", "OTIndi2009.CMACD", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MovingAverageConvergenceDivergence(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        ' The filter fills this before the stack unwinds, so the Catch block can add native
        ' details to the log. If the filter returns False, the exception passes to the caller
        ' without being logged here.
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Assigning to the function name sets the return value just as Return would. If the
            ' inner overload catches and logs an exception, it returns Nothing, and that Nothing
            ' is passed straight through.
            MovingAverageConvergenceDivergence = MovingAverageConvergenceDivergence(SymbolData.ArrClose, nPeriods1, nPeriods2)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            ' No value is assigned once the exception is logged, so the function returns Nothing
            ' rather than an array; callers that index the result must allow for this.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Core MACD: afData may be any series, not only closes. The output has one element per input
    ''' bar, whether it comes from the library or from the fallback.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MACD", "OTIndi2009.CMACD", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MovingAverageConvergenceDivergence(ByVal afData() As Single, ByVal nPeriods1 As Integer, _
     ByVal nPeriods2 As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' indMACD gets the full input length and both periods and fills afResult. Its Boolean
            ' result decides whether the caller gets the cleaned output or the zero fallback.
            If moIndicators.indMACD(0, afData.Length, afData, nPeriods1, nPeriods2, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                ' Marks the failure for the running script but still returns an array, so code
                ' that indexes by bar does not meet Nothing.
                _SetVBAFailure(True)
                ' ReDim on a Single array yields zeros, one per input bar. With 300 bars the bound
                ' is 299 and the array holds 300 zeros. With an empty input the bound is -1 and
                ' the array is empty.
                ReDim afResult(afData.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Trigger line on closing prices: the MACD series smoothed again by an exponential moving
    ''' average of nPeriods3 bars.
    ''' </summary>
    <Editor.CProperty("MACD_Trigger", "", "Indicator", "12,26,9", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MovingAverageConvergenceDivergenceTrigger(ByVal nPeriods1 As Integer, _
     ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Delegates with the closing prices; the three periods keep their order.
            Return MovingAverageConvergenceDivergenceTrigger(SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MACD_Trigger", "", "Indicator", "12,26,9", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MovingAverageConvergenceDivergenceTrigger(ByVal afData() As Single, ByVal nPeriods1 As Integer, _
     ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        ' afResult holds only the raw MACD as an intermediate step. afResult2 is the series that
        ' is returned.
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single, afResult2() As Single
        Try
            ' AndAlso skips the second call after a failed indMACD, so afResult.Length is never
            ' read on an array that may never have been filled. On success the exponential average
            ' covers the whole MACD series. For example, 500 closes give 500 MACD values, which
            ' are smoothed into 500 trigger values.
            If moIndicators.indMACD(0, afData.Length, afData, nPeriods1, nPeriods2, afResult) AndAlso _
                    moIndicators.indExpMovAvg(0, afResult.Length, afResult, nPeriods3, afResult2) Then
                ' Only the final smoothed series is cleaned. The intermediate MACD array is
                ' dropped.
                CIndicatorLib.CleanData(afResult2)
                Return afResult2
            Else
                _SetVBAFailure(True)
                ' Sized from the input rather than from afResult, because afResult may not exist
                ' when the first call fails. This one fallback covers a failure at either step.
                ReDim afResult2(afData.Length - 1)
                Return afResult2
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Both MACrossOverCount overloads call MAXoverCount, so the two names give the same result for
    ''' the same arguments.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MACrossOverCount(ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Uses the current symbol's closing prices; nPeriods and nLookBack are passed on
            ' unchanged.
            Return MAXoverCount(SymbolData.ArrClose, nPeriods, nLookBack)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MACrossOverCount(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Forwards the caller's series directly, so crossover counts can run on any array, not
            ' only closes.
            Return MAXoverCount(afData, nPeriods, nLookBack)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MAXoverCount(ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Same path as MACrossOverCount: the current symbol's closes go into the array
            ' overload.
            Return MAXoverCount(SymbolData.ArrClose, nPeriods, nLookBack)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MAXoverCount(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' nPeriods and nLookBack go to indMACrossOverCount unchanged. Any range checking is
            ' left to that routine, and a False result leads to the zero fallback.
            If moIndicators.indMACrossOverCount(0, afData.Length, afData, nPeriods, nLookBack, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afData.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Histogram on closing prices; the three periods are forwarded in the same order to the array
    ''' overload.
    ''' </summary>
    <Editor.CProperty("MACD_HIST", "OTIndi2009.CMACDHistogram", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MovingAverageConvergenceDivergenceHistogram(ByVal nPeriods1 As Integer, _
     ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            Return MovingAverageConvergenceDivergenceHistogram(SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MACD_HIST", "OTIndi2009.CMACDHistogram", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MovingAverageConvergenceDivergenceHistogram(ByVal afData() As Single, ByVal nPeriods1 As Integer, _
     ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' The histogram comes from a single library call that takes all three periods. There
            ' is one failure point, unlike the two chained calls in the trigger.
            If moIndicators.indMACDHistogram(0, afData.Length, afData, nPeriods1, nPeriods2, nPeriods3, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afData.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MAFI", "OTIndi2009.CMarketFacilitationIndex", "Indicator", "", "", "H,L,V", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MarketFacilitationIndex() As Single()
        ' Passes the current symbol's high, low and volume arrays, in that order.
        Dim sNativeStackInfo As String = String.Empty
        Try
            Return MarketFacilitationIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrVolume)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MAFI", "OTIndi2009.CMarketFacilitationIndex", "Indicator", "", "", "H,L,V", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MarketFacilitationIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVolume() As Single) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' The bar count comes from afHigh alone. afLow and afVolume are passed with it, so
            ' both the output and the fallback follow the length of the high series.
            If moIndicators.indMarketFacilitationIndex(0, afHigh.Length, afHigh, afLow, afVolume, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MASSI", "OTIndi2009.CMassIndex", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MassIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's high and low arrays and both periods.
            Return MassIndex(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods1, nPeriods2)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MASSI", "OTIndi2009.CMassIndex", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MassIndex(ByVal afHigh() As Single, ByVal afLow() As Single, _
     ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' As in MarketFacilitationIndex, afHigh.Length sets the count passed to the library
            ' and the size of any fallback array.
            If moIndicators.indMassIndex(0, afHigh.Length, afHigh, afLow, nPeriods1, nPeriods2, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MP", "OTIndi2009.CMedianPrice", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MedianPrice() As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's high and low arrays; no periods are needed.
            Return MedianPrice(SymbolData.ArrHigh, SymbolData.ArrLow)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MP", "OTIndi2009.CMedianPrice", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MedianPrice(ByVal afHigh() As Single, ByVal afLow() As Single) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' The only input is the pair of high and low arrays. A failure still gives a zero
            ' array sized to the high series.
            If moIndicators.indMedianPrice(0, afHigh.Length, afHigh, afLow, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MOM", "OTIndi2009.CMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function Momentum(ByVal nPeriods As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's closes and the period count.
            Return Momentum(SymbolData.ArrClose, nPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MOM", "OTIndi2009.CMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function Momentum(ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' indMomentum receives nPeriods unchanged. A False result gives afClose.Length zeros
            ' instead of values.
            If moIndicators.indMomentum(0, afClose.Length, afClose, nPeriods, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afClose.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MFI", "OTIndi2009.CMoneyFlowIndex", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Suppress), _
     Editor.COTLanguageFunctions()> _
    Public Function MoneyFlowIndex(ByVal nPeriods As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Passes four series of the current symbol in the order high, low, close, volume,
            ' which the array overload expects.
            Return MoneyFlowIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MFI", "OTIndi2009.CMoneyFlowIndex", "Indicator", "", "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MoneyFlowIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
     ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty, afResult() As Single
        Try
            ' All four arrays and nPeriods go to one library call. The length again comes from
            ' afHigh, which sets the size of the fallback too.
            If moIndicators.indMoneyFlowIndex(0, afHigh.Length, afHigh, afLow, afClose, afVolume, nPeriods, afResult) Then
                CIndicatorLib.CleanData(afResult)
            Else
                _SetVBAFailure(True)
                ReDim afResult(afHigh.Length - 1)
            End If
            Return afResult
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("MOV", "OTIndi2009.CSimpleMovAvg", "Indicator", """S""", "", "C", Editor.CProperty.enuLongsShorts.Mandatory)> _
    Public Function MovingAverage(ByVal nPeriods As Integer, ByVal sType As String) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Delegates with the closing prices; sType is passed on untouched, so its letter is
            ' checked only in the array overload.
            Return MovingAverage(SymbolData.ArrClose, nPeriods, sType)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    <Editor.CProperty("MOV", "OTIndi2009.CSimpleMovAvg", "Indicator", """S""", "", "C", Editor.CProperty.enuLongsShorts.Mandatory), _
     Editor.COTLanguageFunctions()> _
    Public Function MovingAverage(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal sType As String) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' Dispatches on the whole string, so both cases of each letter are listed. For
            ' example, "w" goes to MovingAverageWeighted, while "EMA" or an empty string matches
            ' no case.
            Select Case sType
                Case "E", "e"
                    ' Each branch returns the chosen routine's array directly. Any failure
                    ' handling belongs to that routine, not to this dispatch.
                    Return MovingAverageExponential(afData, nPeriods)
                Case "S", "s"
                    Return MovingAverageSimple(afData, nPeriods)
                Case "T", "t"
                    Return MovingAverageTriangular(afData, nPeriods)
                Case "W", "w"
                    Return MovingAverageWeighted(afData, nPeriods)
                Case "Z", "z"
                    Return MovingAverageZeroLagExponential(afData, nPeriods)
                ' An unknown code is handled like a failed library call: the failure flag is
                ' raised and a zero array is returned.
                Case Else
                    _SetVBAFailure(True)
                    ' An upper bound of Length - 1 gives exactly afData.Length zeros. An empty
                    ' input gives an empty array.
                    Dim afResult(afData.Length - 1) As Single
                    Return afResult
            End Select
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Adaptive moving average on the current symbol's closes.
    ''' </summary>
    <Editor.COTLanguageFunctions(), _
     Editor.CProperty("AMA", "", "Indicator", "14, 14, 14", "", "C", Editor.CProperty.enuLongsShorts.Suppress)> _
    Public Function MovingAverageAdaptive(ByVal nFastPeriods As Integer, _
     ByVal nSlowPeriods As Integer, ByVal nEffPeriods As Integer) As Single()
        Dim sNativeStackInfo As String = String.Empty
        Try
            ' The fast, slow and efficiency periods are forwarded in that order to the overload
            ' that takes a series.
            Return MovingAverageAdaptive(SymbolData.ArrClose, nFastPeriods, nSlowPeriods, nEffPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStackInfo, False)
        End Try
    End Function

End Module
