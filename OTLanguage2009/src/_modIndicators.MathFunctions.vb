' Exposes element-wise and rolling math operations to the scripting language as functions over
' Single series, each one a thin wrapper around a single call on moIndicators. Every data-taking
' function passes the whole input range (start 0, end Length - 1) and an unallocated result array.
' On success the result goes through CIndicatorLib.CleanData. On failure _SetVBAFailure(True) is
' raised and a zero-filled array of the input's length comes back instead. The overloads of
' CUMSUM, MID, MODE and SUM that take no data substitute SymbolData.ArrClose() and delegate to
' their data-taking twin. All functions share one guard: a When filter hands
' Marshal.GetExceptionPointers to FilterNativeException, and only exceptions it accepts reach
' LogError.
Imports System.Runtime.InteropServices
Imports System.Math
Imports ObroVia
Imports ObroVia.modOTError
Imports OTIndi2009
Imports OTIndi2009.CIndicatorLib
Imports Editor
Imports Editor.CProperty
Partial Public Module _modIndicators
    
#Region " INTERNAL "
#Region " VB Functions: Math "
    ''' <summary>
    ''' ATAN wrapper: the output has one element per input element, whether the library call
    ''' succeeds or the zero-filled fallback is used.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("ATAN", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Atangent(ByVal afData() As Single) As Single()
        ' Declared before Try so it is in scope both for the When filter and for the Catch body;
        ' whatever FilterNativeException puts in it is appended to the logged stack under the
        ' native-exception heading.
        Dim strStackData As String = String.Empty
        Try
            ' Left as Nothing here; the only allocation in this method is the ReDim on the failure
            ' path.
            Dim afRet() As Single
            ' Start 0 and end Length - 1 form an inclusive range covering every element; an empty
            ' input gives end -1, and a Nothing input throws on .Length before the library is
            ' reached.
            If (moIndicators.indATan(0, afData.Length - 1, afData, afRet)) Then
                ' Only the successful result is passed through CleanData; the fallback array is
                ' already all zeros.
                CIndicatorLib.CleanData(afRet)
            Else
                ' Raises the failure flag instead of throwing, so the script keeps running with a
                ' usable array.
                _SetVBAFailure(True)
                ' ReDim to Length - 1 yields Length zero elements: a 5-element input gives
                ' afRet(4), five zeros; an empty input gives ReDim afRet(-1), a zero-length array.
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            ' After logging, control falls off the end of the function without a Return, so the
            ' caller receives Nothing rather than an array.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Two-series variant: both arrays go to indATan2 together, but the range and the fallback
    ''' length come only from afData1.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("ATAN2", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Atangent2(ByVal afData1() As Single, ByVal afData2() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' afData2's length is not compared with afData1's here; any mismatch is left to
            ' indATan2 to handle or report through its return value.
            If (moIndicators.indATan2(0, afData1.Length - 1, afData1, afData2, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ' The fallback follows afData1: with 10 and 8 elements, ten zeros come back.
                ReDim afRet(afData1.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Cosine wrapper; same success, fallback and logging flow as ATAN.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("COS", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function CoSine(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indCoSine(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Hyperbolic cosine wrapper with the identical call and fallback pattern.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("COSH", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function CoSineH(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indCoSineH(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' CUMSUM with no arguments runs over the close series; both overloads carry the CUMSUM
    ''' attribute and differ only in their parameter lists.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("CUMSUM", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function CumulativeSum() As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' Resolves to the Single() overload, which has its own filter and Catch, so this outer
            ' handler only sees exceptions from ArrClose or ones the inner filter declined.
            afRet = CumulativeSum(SymbolData.ArrClose())
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    <COTLanguageFunctions(), CProperty("CUMSUM", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function CumulativeSum(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' The same inclusive whole-array range applies here, so the running total starts at
            ' element 0 of whatever series is passed.
            If (moIndicators.indCumulativeSum(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Exponential wrapper; overflowing inputs are left to indExponential and CleanData, and
    ''' nothing is checked on this side.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("EXP", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Exponential(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indExponential(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Fractional-part wrapper built around indFracPortion.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("FRAC", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Fraction(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indFracPortion(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' INT is the only function here that returns Integer(), so its result cannot pass through the
    ''' Single-based CleanData.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("INT", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function GetInt(ByVal afData() As Single) As Integer()
        Dim strStackData As String = String.Empty
        Try
            Dim anRet() As Integer
            ' The success branch is empty on purpose; anRet is returned exactly as the library
            ' call leaves it.
            If (moIndicators.indInteger(0, afData.Length - 1, afData, anRet)) Then
            Else
                _SetVBAFailure(True)
                ' Fallback is Length zero Integers, keeping the same length rule as the Single
                ' functions.
                ReDim anRet(afData.Length - 1)
            End If
            Return anRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Natural-log wrapper; zero and negative inputs are not filtered here and reach indLog as they
    ''' are.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("LOG", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Logarithm(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indLog(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Base-10 log wrapper, structured the same as LOG.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("LOG10", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Logarithm10(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indLog10(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' MID over the close series; nPeriods is passed through unchanged to the data overload.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MID", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function MidPoint(ByVal nPeriods As Integer) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' Argument order differs from the library call: here data comes first, then nPeriods.
            afRet = MidPoint(SymbolData.ArrClose(), nPeriods)
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    <COTLanguageFunctions(), CProperty("MID", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function MidPoint(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' nPeriods goes to indMidPoint before the data array and is not range-checked here;
            ' zero, negative or oversized windows are left to the library's return value.
            If (moIndicators.indMidPoint(0, afData.Length - 1, nPeriods, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' MODE over the close series, forwarding nPeriods and nType in the same order.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MODE", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Mode(ByVal nPeriods As Integer, ByVal nType As Integer) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' Delegates to the three-argument overload, which does the call and the failure
            ' handling.
            afRet = Mode(SymbolData.ArrClose(), nPeriods, nType)
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    <COTLanguageFunctions(), CProperty("MODE", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Mode(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nType As Integer) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' nType is passed to indMode as it is, with no validation or mapping on this side.
            If (moIndicators.indMode(0, afData.Length - 1, nPeriods, nType, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' The exponent is a Double while the data stays Single; one exponent applies to every element.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("POWER", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Power(ByVal afData() As Single, ByVal dblExponent As Double) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' Library order is range, exponent, input, output, unlike the other functions, where
            ' the scalar comes after the range only when there is a period.
            If (moIndicators.indRaiseToPower(0, afData.Length - 1, dblExponent, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Inside this module, an unqualified Round resolves to this array function ahead of the
    ''' imported System.Math.Round.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("ROUND", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Round(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' indRoundTheArray receives the same inclusive 0..Length - 1 range; the result stays
            ' Single rather than Integer.
            If (moIndicators.indRoundTheArray(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Sine wrapper; same flow as COS.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SIN", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Sine(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indSine(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Hyperbolic sine wrapper; same flow as COSH.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SINH", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function SineH(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indSineH(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Square-root wrapper; negative inputs are passed through to indSquareRoot unchecked.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SQRT", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function SquareRoot(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indSquareRoot(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' SUM over the close series; the window length is forwarded unchanged.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SUM", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Summation(ByVal nPeriods As Integer) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' Any exception that the inner overload's filter accepts is logged there, and Nothing
            ' is returned through this call.
            afRet = Summation(SymbolData.ArrClose(), nPeriods)
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    <COTLanguageFunctions(), CProperty("SUM", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Summation(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            ' The same argument layout as MID: range, nPeriods, input, output.
            If (moIndicators.indSummation(0, afData.Length - 1, nPeriods, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Tangent wrapper; inputs near odd multiples of pi/2 are left to indTan and CleanData.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("TAN", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Tangent(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indTan(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

    ''' <summary>
    ''' Hyperbolic tangent wrapper, the last of the element-wise functions, with the same fallback
    ''' and logging as the rest.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("TANH", "", "Math", "", "", "", enuLongsShorts.Shorts)> _
    Public Function Tangenth(ByVal afData() As Single) As Single()
        Dim strStackData As String = String.Empty
        Try
            Dim afRet() As Single
            If (moIndicators.indTanH(0, afData.Length - 1, afData, afRet)) Then
                CIndicatorLib.CleanData(afRet)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Return afRet
        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, strStackData)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strStackData, False)
        End Try
    End Function

#End Region
#End Region
End Module
