' Shared helpers for strategy blocks: decide whether an optimization is due, turn date settings
' into backtest and forward-test record ranges, switch the data series to another symbol or
' timeframe, map record ranges between series of different periodicity, and move named Single
' arrays in and out of a voting result store. AdjustSymbol and AdjustTimeFrame pick the series to
' run on, and AdjustInterval then re-maps a record range onto it through ConvertRecord, which does
' the date matching. Each Catch runs only when FilterNativeException accepts the exception; after
' logging, a function returns its type's default (False, 0 or Nothing), except ConvertRecord,
' which returns -1.
Option Strict On
Option Explicit On

Imports ObroVia

Public Class CStrategyBlockUtils
    ''' <summary>
    ''' The constructor is private and every member is Shared, so the class is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Checks run in order and the first match wins: the bOptimized flag, then a settings date
    ''' newer than the last optimization, then whether the last optimization falls before the
    ''' backtest end date that applies to the current mode.
    ''' </summary>
    Public Shared Function NeedToOptimize(ByVal tSettings As TypeAnalyzeSettings, ByVal dSettingsDate As Date) As Boolean

        Dim strSource As String = String.Empty

        Try

            If tSettings.bOptimized Then Return True
            If dSettingsDate > tSettings.dLastOptimized Then Return True

            ' In as-needed mode the symbol's own backtest end date is compared; otherwise the
            ' global one is. For example, last optimized on the 10th with an end date of the 12th
            ' gives True.
            If tSettings.bOptimizeAsNeeded Then
                Return (tSettings.dLastOptimized < tSettings.dSymBTEndDate)
            Else
                Return (tSettings.dLastOptimized < tSettings.dBTEndDate)
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    ''' <summary>
    ''' Fills the four ByRef outputs with the first record and length of the backtest and
    ''' forward-test windows, as record indexes into oDP. All four are zeroed first, so an empty
    ''' series returns False with zero-length windows.
    ''' </summary>
    Public Shared Function GetOptimizationIntervals(ByVal oDP As CNSDPBase, ByVal tSettings As TypeAnalyzeSettings, ByRef nBegBT As Integer, ByRef nLenBT As Integer, ByRef nBegFT As Integer, ByRef nLenFT As Integer) As Boolean

        Dim strSource As String = String.Empty
        Dim nEndRec As Integer

        Try

            Dim nEndFT As Integer
            Dim nLastRec As Integer
            Dim bAdjustEndRec As Boolean

            nBegBT = 0
            nLenBT = 0
            nBegFT = 0
            nLenFT = 0

            If oDP.NumRec = 0 Then Return False

            nLastRec = oDP.NumRec - 1

            ' The symbol's own start and end dates are used only if both are found (a negative
            ' index is treated as not found) and the start lies before the end. Otherwise, and
            ' always outside as-needed mode, the global settings decide the backtest window.
            If tSettings.bOptimizeAsNeeded Then
                nEndRec = oDP.FindRecordByDate(tSettings.dSymBTEndDate)
                nBegBT = oDP.FindRecordByDate(tSettings.dSymBTStartDate)
                bAdjustEndRec = ((nEndRec < 0) Or (nBegBT < 0) Or (nBegBT >= nEndRec))
            Else
                bAdjustEndRec = True
            End If

            ' Floating backtest: the window ends at the record for dBTEndDate and reaches nLenBT
            ' records back. The forward test starts right after it and spans nLenFT records. For
            ' example, with the end at 499, nLenBT 200 and nLenFT 50, the backtest is 300..499 and
            ' the forward test is 500..549.
            If tSettings.bFloatingBacktest Then
                If bAdjustEndRec Then
                    nEndRec = oDP.FindRecordByDate(tSettings.dBTEndDate)
                    ' This runs only when the end was re-read from the global date, so a valid
                    ' symbol-specific start is kept.
                    nBegBT = nEndRec - (tSettings.nLenBT - 1)
                End If
                nBegFT = nEndRec + 1
                nEndFT = nBegFT + (tSettings.nLenFT - 1)
            Else
                If bAdjustEndRec Then
                    nEndRec = oDP.FindRecordByDate(tSettings.dBTFixedEndDate)
                    nBegBT = oDP.FindRecordByDate(tSettings.dBTFixedStartDate)
                End If
                ' This default start right after the backtest is kept only for a floating forward
                ' test. A fixed forward test replaces it with its own dates.
                nBegFT = nEndRec + 1
                If tSettings.bFloatingForwadTest Then
                    ' A floating forward test always runs to the last record in the series.
                    nEndFT = nLastRec
                Else
                    nBegFT = oDP.FindRecordByDate(tSettings.dFTFixedStartDate)
                    nEndFT = oDP.FindRecordByDate(tSettings.dFTFixedEndDate)
                End If
            End If

            ' The bounds are applied from the forward-test end backwards, each one using the value
            ' checked just before it. Each upper bound sits one past the previous end, so a window
            ' can come out with length zero; for example, nBegFT = nEndFT + 1 gives nLenFT = 0.
            IntRangeCheck(nEndFT, -1, nLastRec)
            IntRangeCheck(nBegFT, 0, nEndFT + 1)
            IntRangeCheck(nEndRec, -1, nBegFT)
            IntRangeCheck(nBegBT, 0, nEndRec + 1)

            ' Both lengths are inclusive counts. With the example above, 499 - 300 + 1 = 200 and
            ' 549 - 500 + 1 = 50.
            nLenBT = nEndRec - nBegBT + 1
            nLenFT = nEndFT - nBegFT + 1

            Return True

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    ''' <summary>
    ''' Chooses the series the run works on: a different symbol if one is given, otherwise a
    ''' different periodicity or compression. It then re-maps nStartRec/nNumRec onto that series.
    ''' Returns True with nothing changed when both already match oDPMain.
    ''' </summary>
    Public Shared Function AdjustSymbol(ByVal sUniqueId As String,
                                        ByVal oDPMain As CNSDPBase,
                                        ByVal sSymbol As String,
                                        ByVal oPeriod As CPeriod,
                                        ByRef oDPRun As CNSDPBase,
                                        ByRef bDPChanged As Boolean,
                                        ByRef oSymbol As INSSymbol,
                                        ByRef bSymbolChanged As Boolean,
                                        ByRef oSignals As CVotingSignalsBase,
                                        ByRef oResult As CVotingResultBase,
                                        ByRef nStartRec As Integer,
                                        ByRef nNumRec As Integer) As Boolean

        Dim strSource As String = String.Empty

        Try

            Dim tNewSymbol As tSymbol

            bSymbolChanged = False
            bDPChanged = False

            ' A non-empty symbol that differs from the main series takes precedence over any
            ' change of period.
            If ((sSymbol.Length > 0) And (oDPMain.Symbol <> sSymbol)) Then

                oDPRun = oDPMain.GetDPEx(sSymbol, "", "", enuSymbolType.stNONE, oPeriod.Periodicity, oPeriod.Compression)

                If Not oDPRun Is Nothing Then

                    ' The signals are pointed at the new series' identity before the result
                    ' lookup, so they stay switched even if the lookups below return False.
                    bDPChanged = True

                    With oDPRun

                        oSignals.SetSymbol(.Symbol)
                        oSignals.SetCountry(.Country)
                        oSignals.SetExchange(.Exchange)
                        oSignals.SetSymbolType(.SymbolType)

                        ' oResult and oSymbol are replaced by the objects their own
                        ' GetResult/GetConfirmSymbol calls return. A Nothing from either ends the
                        ' call with False, and bDPChanged is left True.
                        oResult = oResult.GetResult(sUniqueId, .Symbol, .Country, .Exchange, .SymbolType)
                        If oResult Is Nothing Then Return False

                        ' tNewSymbol carries the identity of the main series, not of the new one;
                        ' it is handed to GetConfirmSymbol alongside the new series' identity.
                        With tNewSymbol
                            .sSymbol = oDPMain.Symbol
                            .sCountry = oDPMain.Country
                            .sExchange = oDPMain.Exchange
                            .nSymbolType = oDPMain.SymbolType
                        End With

                        oSymbol = oSymbol.GetConfirmSymbol(.Symbol, .Country, .Exchange, .SymbolType, tNewSymbol, True)
                        If oSymbol Is Nothing Then Return False

                        bSymbolChanged = True

                    End With

                End If

            ElseIf (oDPMain.Periodicity <> oPeriod.Periodicity) Or (oDPMain.Compression <> oPeriod.Compression) Then

                oDPRun = oDPMain.GetDP(enuDPConfirmation.notNone, oPeriod.Periodicity, oPeriod.Compression)
                bDPChanged = True

            Else

                Return True

            End If

            ' This catches a failed GetDPEx or GetDP. An empty new series is accepted as is, with
            ' the record range left unmapped.
            If oDPRun Is Nothing Then Return False
            If oDPRun.NumRec = 0 Then Return True

            Return AdjustInterval(oDPMain, oDPRun, nStartRec, nNumRec)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    ''' <summary>
    ''' nTimeframe is an offset within the sorted list of periods: 0 keeps oPeriod, and -1 or +1
    ''' moves to the neighbouring entry. An offset that lands outside the list returns False and
    ''' leaves oPeriod unchanged.
    ''' </summary>
    Public Shared Function AdjustTimeFrame(ByVal oDP As CNSDPBase,
                                           ByVal oColTimeFrames As SortedList,
                                           ByVal nTimeframe As Integer,
                                           ByRef oPeriod As CPeriod,
                                           ByRef oDPRun As CNSDPBase) As Boolean

        Dim strSource As String = String.Empty

        Try

            Dim nIndexP As Integer

            If nTimeframe <> 0 Then
                nIndexP = oColTimeFrames.IndexOfKey(oPeriod)
                nIndexP += nTimeframe
                If ((nIndexP < 0) Or (nIndexP >= oColTimeFrames.Count)) Then Return False
                ' oPeriod is replaced with the neighbouring period, so the caller sees the period
                ' actually used.
                oPeriod = CType(oColTimeFrames.GetByIndex(nIndexP), CPeriod)
            End If

            ' When the period already matches oDP, the same series object is returned instead of
            ' fetching a new one.
            If ((oDP.Periodicity = oPeriod.Periodicity) And (oDP.Compression = oPeriod.Compression)) Then
                oDPRun = oDP
                Return True
            End If

            oDPRun = oDP.GetDP(enuDPConfirmation.notNone, oPeriod.Periodicity, oPeriod.Compression)

            Return (Not (oDPRun Is Nothing))

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    ''' <summary>
    ''' Re-maps the inclusive record range nStartRec .. nStartRec + nNumRec - 1 of oDPFrom onto
    ''' oDPTo and writes the new range back into the same two parameters. The start is mapped with
    ''' bUpperInterval False and the end with it True, so a coarse range widens to every finer
    ''' record it covers.
    ''' </summary>
    Public Shared Function AdjustInterval(ByVal oDPFrom As CNSDPBase,
                                          ByVal oDPTo As CNSDPBase,
                                          ByRef nStartRec As Integer,
                                          ByRef nNumRec As Integer) As Boolean

        Dim strSource As String = String.Empty

        Try

            Dim nBeg As Integer
            Dim nEnd As Integer

            ' An empty range or an empty series on either side leaves the range untouched and
            ' returns False.
            If ((nNumRec = 0) Or (oDPFrom.NumRec = 0) Or (oDPTo.NumRec = 0)) Then Return False

            nBeg = ConvertRecord(CType(oDPFrom, COTDPBase), CType(oDPTo, COTDPBase), nStartRec, False, False)
            ' A start that cannot be mapped is clamped to the first record, but an unmappable end
            ' fails the call. For example, if records 10..14 map to 2..3, the result is nStartRec
            ' 2 with nNumRec 2.
            If nBeg < 0 Then nBeg = 0

            nEnd = ConvertRecord(CType(oDPFrom, COTDPBase), CType(oDPTo, COTDPBase), nStartRec + nNumRec - 1, False, True)
            If nEnd < 0 Then Return False

            nStartRec = nBeg
            nNumRec = nEnd - nBeg + 1

            Return True

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    Private Const DATE_SECOND As Double = 1 / (24 * 3600)
    Private Const DATE_EPSILON As Double = 1.1574074074074074E-06
    Private Const DATE_EARLIEST As Date = #1/2/1970#

    ''' <summary>
    ''' Returns the oDPTo record matching record nRecFrom of oDPFrom, or -1. With bExactMatch False,
    ''' the record FindRecordByDate locates is accepted even when its date differs.
    ''' </summary>
    Public Shared Function ConvertRecord(ByVal oDPFrom As COTDPBase,
                                         ByVal oDPTo As COTDPBase,
                                         ByVal nRecFrom As Integer,
                                         ByVal bExactMatch As Boolean,
                                         ByVal bUpperInterval As Boolean) As Integer

        Dim strSource As String = String.Empty

        Try

            Dim dDateFrom As Date
            Dim dDateTo As Date
            Dim nRecTo As Integer
            Dim dDate As Date

            If ((nRecFrom < 0) Or (nRecFrom >= oDPFrom.NumRec)) Then Return -1
            dDateFrom = oDPFrom.Date(nRecFrom)

            ' A midnight date on a non-intraday series is passed through AdjustDailyDate before
            ' comparing. The same is done for the target date below, so both sides are compared in
            ' the same form. A failed adjustment returns -1.
            If dDateFrom.TimeOfDay.Ticks = 0 Then
                If Not CPeriod.IsIntradayPeriodicity(oDPFrom.Periodicity) Then
                    If Not oDPFrom.TradePeriodPC.AdjustDailyDate(dDateFrom, True, dDateFrom) Then
                        Return -1
                    End If
                End If
            End If

            ' Fast path: with the same periodicity and compression, the same index is returned
            ' when the target holds the same date there.
            If oDPFrom.Periodicity = oDPTo.Periodicity Then
                If oDPFrom.Compression = oDPTo.Compression Then
                    If nRecFrom < oDPTo.NumRec Then
                        If oDPTo.Date(nRecFrom) = dDateFrom Then Return nRecFrom
                    End If
                End If
            End If

            nRecTo = oDPTo.FindRecordByDate(dDateFrom)

            If nRecTo < 0 Then Return -1

            dDateTo = oDPTo.Date(nRecTo)

            If dDateTo.TimeOfDay.Ticks = 0 Then
                If Not CPeriod.IsIntradayPeriodicity(oDPTo.Periodicity) Then
                    If Not oDPTo.TradePeriodPC.AdjustDailyDate(dDateTo, True, dDateTo) Then
                        Return -1
                    End If
                End If
            End If

            ' This branch is taken when the source's periodicity, or its compression at equal
            ' periodicity, compares greater than the target's.
            If ((oDPFrom.Periodicity > oDPTo.Periodicity) Or ((oDPFrom.Periodicity = oDPTo.Periodicity) And (oDPFrom.Compression > oDPTo.Compression))) Then
                If bUpperInterval Then
                    ' For the upper end, the target record is found for a moment five seconds
                    ' before the source's next trade date, that is, just before the bar after the
                    ' source record begins. That record then goes through the final date
                    ' comparison.
                    dDate = oDPFrom.TradePeriodPC.NextTradeDate(dDateFrom)
                    dDate = dDate.AddSeconds(-5)
                    dDateTo = oDPTo.TradePeriodPC.MakeTradeDate(dDate)
                    nRecTo = oDPTo.FindRecordByDate(dDateTo)
                    If nRecTo >= 0 Then
                        GoTo _checkdates
                    Else
                        Return -1
                    End If
                Else
                    ' For the lower end, the target date is rebuilt as a source-period date. If it
                    ' falls in the same source bar as nRecFrom, the target record is accepted.
                    dDateFrom = oDPFrom.TradePeriodPC.MakeTradeDate(dDateTo)
                    If dDateFrom = oDPFrom.Date(nRecFrom) Then Return nRecTo
                End If
            ElseIf ((oDPTo.Periodicity > oDPFrom.Periodicity) Or ((oDPTo.Periodicity = oDPFrom.Periodicity) And (oDPTo.Compression > oDPFrom.Compression))) Then
                ' When the target compares greater, the source date is rebuilt as a target-period
                ' date and checked against the record found.
                dDateTo = oDPTo.TradePeriodPC.MakeTradeDate(dDateFrom)
                If dDateTo = oDPTo.Date(nRecTo) Then Return nRecTo
            End If

_checkdates:

            If dDateTo = dDateFrom Then Return nRecTo

            ' Without an exact date match, an exact request fails, and otherwise the record found
            ' by date is returned.
            If bExactMatch Then Return -1

            Return nRecTo

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Flattens a SortedList of name to Single() into the TypeResult array that oResult.SaveResults
    ''' takes, in the list's key order. An empty list saves nothing.
    ''' </summary>
    Public Shared Sub SaveResults(ByVal oResult As CVotingResultBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByVal oListItems As SortedList)

        Dim strSource As String = String.Empty

        Try

            Dim aTypeResults() As TypeResult
            Dim nIndex As Integer

            If oListItems.Count = 0 Then Exit Sub

            ReDim aTypeResults(oListItems.Count - 1)

            For nIndex = 0 To oListItems.Count - 1
                With aTypeResults(nIndex)
                    .sItem = CStr(oListItems.GetKey(nIndex))
                    ' Each value in the list must be a Single array. nNumValues is taken from that
                    ' array's length.
                    .afValues = CType(oListItems.GetByIndex(nIndex), Single())
                    .nNumValues = .afValues.Length
                End With
            Next

            oResult.SaveResults(nPeriodicity, nCompression, sItem, oListItems.Count, aTypeResults)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Sub

    ''' <summary>
    ''' This is the reverse of SaveResults. oListItems is always replaced by a new SortedList sized
    ''' to the loaded count, and the count is returned.
    ''' </summary>
    Public Shared Function LoadResults(ByVal oResult As CVotingResultBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByRef oListItems As SortedList) As Integer

        Dim strSource As String = String.Empty

        Try

            Dim aTypeResults() As TypeResult
            Dim nIndex As Integer
            Dim tItem As TypeResult

            Dim nNumItems As Integer

            aTypeResults = Nothing

            nNumItems = oResult.LoadResults(nPeriodicity, nCompression, sItem, aTypeResults)

            oListItems = New SortedList(nNumItems)

            For nIndex = 0 To nNumItems - 1
                tItem = CType(aTypeResults.GetValue(nIndex), TypeResult)
                ' SortedList.Add throws on a duplicate key, so repeated item names in the stored
                ' results end in the Catch.
                oListItems.Add(tItem.sItem, tItem.afValues)
            Next

            Return nNumItems

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    ''' <summary>
    ''' Loads every result under sItem and searches them one by one for sSubItem using
    ''' String.CompareTo. On a match, afValues receives a new array holding that item's values.
    ''' Returns False when nothing matches.
    ''' </summary>
    Public Shared Function LoadResult(ByVal oResult As CVotingResultBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByVal sSubItem As String, ByRef afValues() As Single) As Boolean

        Dim strSource As String = String.Empty

        Try

            Dim aTypeResults() As TypeResult
            Dim nIndex As Integer
            Dim tItem As TypeResult

            Dim nNumItems As Integer

            aTypeResults = Nothing

            nNumItems = oResult.LoadResults(nPeriodicity, nCompression, sItem, aTypeResults)

            For nIndex = 0 To nNumItems - 1
                tItem = CType(aTypeResults.GetValue(nIndex), TypeResult)
                If tItem.sItem.CompareTo(sSubItem) = 0 Then
                    ' The ReDim gives the caller a new array sized by the stored nNumValues before
                    ' the values are copied in.
                    ReDim afValues(tItem.nNumValues - 1)
                    tItem.afValues.CopyTo(afValues, 0)
                    Return True
                End If
            Next

            Return False

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Function

    ''' <summary>
    ''' Saves one named array as a single TypeResult under sItem. An empty array is skipped, so
    ''' nothing is written for it.
    ''' </summary>
    Public Shared Sub SaveResult(ByVal oResult As CVotingResultBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sItem As String, ByVal sSubItem As String, ByVal afValues() As Single)

        Dim strSource As String = String.Empty

        Try

            Dim aTypeResults() As TypeResult

            If afValues.Length = 0 Then Exit Sub

            ReDim aTypeResults(0)

            With aTypeResults(0)
                .sItem = sSubItem
                ' The caller's array itself is placed in the TypeResult, not a copy of it.
                .afValues = afValues
                .nNumValues = afValues.Length
            End With

            oResult.SaveResults(nPeriodicity, nCompression, sItem, 1, aTypeResults)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strSource)
            LogError(ex,
                     Err.Number,
                     Err.Description,
                     ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strSource,
                     False)
        End Try

    End Sub

End Class
