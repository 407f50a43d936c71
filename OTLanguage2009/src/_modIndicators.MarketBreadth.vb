' Wraps a set of market-breadth series and three math transforms as script-callable language
' functions, each handing the real computation to moIndicators and then normalising what comes
' back. The breadth functions ask for a series by indicator constant and exchange against the
' current SymbolData. On success they run CleanData and grow the result to at least
' SymbolData.NumRec elements, and four of them first smooth the raw series with a simple moving
' average. The math functions work over the whole input array and size their result from it. Every
' function reports a library failure through _SetVBAFailure(True) and still returns a zero-filled
' array of the expected length.
Option Explicit On
Option Strict On

Imports ObroVia
Imports ObroVia.CIndicatorLibBase
Imports Editor

Partial Public Module _modIndicators


#Region "MarketBreadth"

    ''' <summary>
    ''' The attribute ties the function to the short name MB_AD and the "Market Breadth" category.
    ''' The breadth functions below repeat this body and differ only in the indicator constant, the
    ''' exchange source and, for some, a smoothing step, so a change to this pattern usually has to
    ''' be made in each of them.
    ''' </summary>
    <CProperty("MB_AD", "OTIndi2009.CMarketBreadthAD", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_AdvanceDeclineLine(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        ' Declared outside the Try so the exception filter and the Catch block can both use it,
        ' since a variable declared inside a Try block is out of scope in its Catch.
        Dim sERR_NATIVE As String = String.Empty

        Try
            ' Left unallocated here. On the success path its contents come from the
            ' indMarketBreadth call, and on the failure path the ReDim below creates it. lNumRec
            ' and lOffset are only passed to that call and are not read afterwards in this
            ' function.
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            ' Only a True return keeps the fetched series. False sends control to the Else branch,
            ' which replaces whatever afIndicator holds with a new zero array.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkAdvanceDecline, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                ' Runs on the success path before padding, so the zero elements added on the next
                ' line never pass through CleanData.
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                ' For example, with SymbolData.NumRec = 500 and a 480-element result, ReDim
                ' Preserve to upper bound 499 keeps elements 0 to 479 and sets 480 to 499 to 0. A
                ' result already 500 or longer is left unchanged, so it is never truncated.
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                ' Flags the failure instead of throwing, so script execution continues with the
                ' zero series built on the next line.
                _SetVBAFailure(True)
                ' Builds NumRec elements, all 0 because Single defaults to zero. If NumRec is 0
                ' the upper bound is -1 and the array is empty.
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            ' Assigning to the function name sets the return value. If an exception reaches the
            ' Catch first, this line never runs and the caller receives Nothing.
            MB_AdvanceDeclineLine = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ' The When filter runs before the stack unwinds, which is why exception pointers can
            ' still be read inside it. Exceptions for which FilterNativeException returns False
            ' are not caught here and pass on to the caller. When one is caught, the logged text
            ' joins the managed stack trace with whatever sERR_NATIVE holds after the filter ran,
            ' and the function returns Nothing.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Same flow as MB_AdvanceDeclineLine with the conmkAbove50 constant. The returned array is at
    ''' least SymbolData.NumRec long on both the success and the failure path, so scripts can index
    ''' it by bar.
    ''' </summary>
    <CProperty("MB_50MA", "OTIndi2009.CMarketBreadth50", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_Above50MA(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            ' nExchange is passed through without any check here; whether a given exchange is
            ' supported is decided only by the True or False that comes back.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkAbove50, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_Above50MA = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Identical to MB_Above50MA except for the conmkAbove150 constant. Keep the two in step if the
    ''' padding or failure handling changes.
    ''' </summary>
    <CProperty("MB_150MA", "OTIndi2009.CMarketBreadth150", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_Above150MA(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkAbove150, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_Above150MA = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Uses the conmkAbove200 constant and otherwise follows the single-step breadth pattern:
    ''' fetch, clean, pad to NumRec, or flag the failure and return zeros.
    ''' </summary>
    <CProperty("MB_200MA", "OTIndi2009.CMarketBreadth200", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_Above200MA(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkAbove200, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_Above200MA = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Requests the conmkHighLowRatio2Week series for nExchange. No parameter sets the two-week
    ''' span; it is implied by the constant alone.
    ''' </summary>
    <CProperty("MB_HL2WK", "OTIndi2009.CMarketBreadth2W", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_HighLowRatio2Week(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkHighLowRatio2Week, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_HighLowRatio2Week = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' The four-week counterpart of MB_HighLowRatio2Week, selected only by the
    ''' conmkHighLowRatio4Week constant.
    ''' </summary>
    <CProperty("MB_HL4WK", "OTIndi2009.CMarketBreadth4W", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_HighLowRatio4Week(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkHighLowRatio4Week, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_HighLowRatio4Week = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Builds its result in two stages, unlike the single-step breadth functions. It fetches the
    ''' raw trader-index series for nExchange, smooths it over nPeriods with a simple moving
    ''' average, and returns only the smoothed series.
    ''' </summary>
    <CProperty("MB_TRIN", "OTIndi2009.CMarketBreadthARMS", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_TradersIndex(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange, _
                                    ByVal nPeriods As Integer) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            ' Holds the raw series only as input to the averaging call. It is never cleaned,
            ' padded or returned.
            Dim afMarketBreadth() As Single     'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim afWorkArea() As Single          'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            ' AndAlso short-circuits, so indSimpleMovAvg runs only after a successful fetch and
            ' receives lOffset and lNumRec as the fetch left them. This is the only place those
            ' outputs are read. A False from either call lands in the Else branch, so the caller
            ' cannot tell which stage failed. nPeriods is not range-checked here.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkTraderIndex, nExchange, SymbolData, afMarketBreadth, lOffset, lNumRec) AndAlso _
               moIndicators.indSimpleMovAvg(lOffset, lNumRec, afMarketBreadth, nPeriods, afWorkArea) Then
                ' CleanData and padding apply to the averaged array. For example, 480 averaged
                ' values against NumRec 500 become 500, with the last 20 set to zero.
                OTIndi2009.CIndicatorLib.CleanData(afWorkArea)
                If afWorkArea.Length < SymbolData.NumRec Then ReDim Preserve afWorkArea(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afWorkArea(SymbolData.NumRec - 1)
            End If

            MB_TradersIndex = afWorkArea

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Single-step breadth function for the conmkBullishPercentIndex constant. Its nExchange choice
    ''' is the only input besides SymbolData.
    ''' </summary>
    <CProperty("MB_BPI", "OTIndi2009.CMarketBreadthBPI", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_BullishPercentIndex(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkBullishPercentIndex, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_BullishPercentIndex = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Returns the conmkMcClellanOscillator series as fetched, with no local smoothing or period
    ''' argument.
    ''' </summary>
    <CProperty("MB_MCO", "OTIndi2009.CMarketBreadthMCO", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_McClellanOscillator(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkMcClellanOscillator, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_McClellanOscillator = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Same single-step flow with the conmkMcClellanSummationIndex constant. The zero padding at
    ''' the end adds zeros rather than carrying the last value forward.
    ''' </summary>
    <CProperty("MB_MSI", "OTIndi2009.CMarketBreadthMSI", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_McClellanSummationIndex(ByVal nExchange As ObroVia.CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkMcClellanSummationIndex, nExchange, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_McClellanSummationIndex = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Takes no exchange argument because the fetch below is fixed to conCBOE. Like
    ''' MB_TradersIndex, it smooths the fetched series over nPeriods before returning it.
    ''' </summary>
    <CProperty("MB_PCRE", "OTIndi2009.CMarketBreadthPCRE", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_PutCallRatioEquities(ByVal nPeriods As Integer) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afMarketBreadth() As Single     'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim afWorkArea() As Single          'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            ' The exchange is always conCBOE, whatever SymbolData refers to. The fetched series
            ' then feeds indSimpleMovAvg with the offset and count the fetch produced.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkPutCallRatioEquities, enuMarketBreadthExchange.conCBOE, SymbolData, afMarketBreadth, lOffset, lNumRec) AndAlso _
               moIndicators.indSimpleMovAvg(lOffset, lNumRec, afMarketBreadth, nPeriods, afWorkArea) Then
                OTIndi2009.CIndicatorLib.CleanData(afWorkArea)
                If afWorkArea.Length < SymbolData.NumRec Then ReDim Preserve afWorkArea(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afWorkArea(SymbolData.NumRec - 1)
            End If

            MB_PutCallRatioEquities = afWorkArea

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Differs from MB_PutCallRatioEquities only in the conmkPutCallRatioIndexes constant.
    ''' </summary>
    <CProperty("MB_PCRI", "OTIndi2009.CMarketBreadthPCRI", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_PutCallRatioIndexes(ByVal nPeriods As Integer) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afMarketBreadth() As Single     'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim afWorkArea() As Single          'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            ' Fixed to conCBOE like the other put/call functions; a failure in either the fetch or
            ' the average yields a zero series of NumRec elements.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkPutCallRatioIndexes, enuMarketBreadthExchange.conCBOE, SymbolData, afMarketBreadth, lOffset, lNumRec) AndAlso _
               moIndicators.indSimpleMovAvg(lOffset, lNumRec, afMarketBreadth, nPeriods, afWorkArea) Then
                OTIndi2009.CIndicatorLib.CleanData(afWorkArea)
                If afWorkArea.Length < SymbolData.NumRec Then ReDim Preserve afWorkArea(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afWorkArea(SymbolData.NumRec - 1)
            End If

            MB_PutCallRatioIndexes = afWorkArea

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Third put/call variant, using the conmkPutCallRatioTotal constant with the same
    ''' fetch-then-average chain.
    ''' </summary>
    <CProperty("MB_PCRT", "OTIndi2009.CMarketBreadthPCRT", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_PutCallRatioTotal(ByVal nPeriods As Integer) As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afMarketBreadth() As Single     'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim afWorkArea() As Single          'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkPutCallRatioTotal, enuMarketBreadthExchange.conCBOE, SymbolData, afMarketBreadth, lOffset, lNumRec) AndAlso _
               moIndicators.indSimpleMovAvg(lOffset, lNumRec, afMarketBreadth, nPeriods, afWorkArea) Then
                OTIndi2009.CIndicatorLib.CleanData(afWorkArea)
                If afWorkArea.Length < SymbolData.NumRec Then ReDim Preserve afWorkArea(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afWorkArea(SymbolData.NumRec - 1)
            End If

            MB_PutCallRatioTotal = afWorkArea

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    ''' <summary>
    ''' Has no parameters: the exchange is fixed to conCBOE and no smoothing is applied, so the
    ''' result is the fetched series after CleanData and padding.
    ''' </summary>
    <CProperty("MB_VIX", "OTIndi2009.CMarketBreadthVIX", "Market Breadth", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function MB_VolatilityIndex() As Single()

        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed
            Dim lNumRec As Integer
            Dim lOffset As Integer

            ' Because nothing varies between calls, repeated calls for the same SymbolData pass
            ' identical arguments to indMarketBreadth.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.conmkVIX, enuMarketBreadthExchange.conCBOE, SymbolData, afIndicator, lOffset, lNumRec) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
                If afIndicator.Length < SymbolData.NumRec Then ReDim Preserve afIndicator(SymbolData.NumRec - 1)   'pad with zeros for data beyond current date with no quotes
            Else
                _SetVBAFailure(True)
                ReDim afIndicator(SymbolData.NumRec - 1)
            End If

            MB_VolatilityIndex = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

#End Region

#Region "MathIndicators"
    'MathIndicators

    <CProperty("ABS", "", "Math", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function Absolute(ByVal afData() As Single) As Single()

        ' Passes the full index range of afData to indAbsoluteValue. It has no link to SymbolData,
        ' so the result is not padded to NumRec, and on failure its length matches the input.
        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed

            ' A 10-element input gives the range 0 to 9. An empty input gives 0 to -1, and on
            ' failure ReDim with upper bound -1 yields an empty array. If afData is Nothing,
            ' reading Length throws before the library is called, and the Catch filter decides
            ' whether it is logged.
            If moIndicators.indAbsoluteValue(0, afData.Length - 1, afData, afIndicator) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
            Else
                _SetVBAFailure(True)
                ' A zero-filled result the same length as afData, so callers can still index it in
                ' step with the input.
                ReDim afIndicator(afData.Length - 1)
            End If

            Absolute = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    <CProperty("ACOS", "", "Math", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function Acosine(ByVal afData() As Single) As Single()

        ' Same shape as Absolute but calls indACoSine. On success the array is kept at whatever
        ' length the library returns, because no padding step exists for the math functions.
        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed

            If moIndicators.indACoSine(0, afData.Length - 1, afData, afIndicator) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
            Else
                _SetVBAFailure(True)
                ' On failure the result is sized from afData, not from SymbolData.NumRec, so it
                ' lines up with the input series.
                ReDim afIndicator(afData.Length - 1)
            End If

            Acosine = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

    <CProperty("ASIN", "", "Math", "", "", "", CProperty.enuLongsShorts.Short), COTLanguageFunctions()> _
    Public Function Asine(ByVal afData() As Single) As Single()

        ' Same shape as Acosine but calls indASine, with the full range 0 to afData.Length - 1 and
        ' the same zero-array fallback.
        Dim sERR_NATIVE As String = String.Empty

        Try
            Dim afIndicator() As Single         'Here!  - Don't ReDim Me!                                  '  this should remain as Dim'ed

            If moIndicators.indASine(0, afData.Length - 1, afData, afIndicator) Then
                OTIndi2009.CIndicatorLib.CleanData(afIndicator)
            Else
                _SetVBAFailure(True)
                ' An empty afData gives an empty result here, because the upper bound is -1.
                ReDim afIndicator(afData.Length - 1)
            End If

            Asine = afIndicator

        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sERR_NATIVE)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sERR_NATIVE, False)
        End Try

    End Function

#End Region

End Module
