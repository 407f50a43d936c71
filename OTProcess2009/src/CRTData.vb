Option Compare Text
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTVotingEngine2009
Imports BradaTia

<ComClass("381B72BD-28E5-4EF3-BCF1-57563AE95FBD", "5868592A-D55C-4E23-AAF7-C2793495B44B")> _
Partial Public Class CRTData
    Implements IOTRTData
    Implements IOTDataNotify

#Region " Load Data "
    '**************************************************************************************
    'Name:   LoadRTData
    'Inputs: nNumRecsToLoad - This number is used to determine whether to load a very small grid of datapoints or
    '                         to create a complete set for the entire history of the Tradeperiod of this DP.
    '
    '        dStartDate - The desired date of the first record.
    '        nPeriodicity - The periodicity of the data being loaded.
    '        nCompression - The compression of the data being loaded.
    '        oDP - The datapoint that is being processed.
    'Outputs: bDirty - True if the Arrays were changed., False if the array are unchanged.
    '        dLastUpdated - The date that the data was last updated
    'Effects: Data from the data server on disk is loaded into the passed data arrays.
    '**************************************************************************************
    Private Sub LoadRTData(ByVal nPeriodicity As enuPeriodicity, _
                           ByVal nCompression As Short, _
                           ByVal dStartDate As Date, _
                           ByVal nNumRecsToLoad As Integer, _
                           ByVal oDP As CDP, _
                           ByRef bDirty As Boolean, _
                           ByRef dLastUpdated As Date)

        ' In test profiles an EndOfDay request is loaded as Intraday with compression 30, and
        ' the loop below then steps to smaller compressions until some load returns records.
        ' Only these local values change; oDP keeps its own periodicity and compression.
        Dim nIndex As Integer
        Dim nStartRec As Integer
        Dim nNumExtraRecs As Integer
        Dim dReturnedDateTime() As Date
        Dim afReturnedOpen() As Single
        Dim afReturnedHigh() As Single
        Dim afReturnedLow() As Single
        Dim afReturnedClose() As Single
        Dim afReturnedVolume() As Single
        Dim afReturnedOpenInt() As Single
        Dim dMakeDate As Date
        Dim nProfileMode As enuProfileMode 'dCF 2 bug fix
        Dim nLowerCompression As Short
        Dim nLowerPeriodicity As enuPeriodicity

        dMakeDate = Now
        bDirty = False  'False unless the record is displaced
        ' #1/1/1900# means "never saved". It is also what callers get back when the symbol is
        ' an AT_INDEX or no loader exists. CreateDP_RT checks for this value before trusting
        ' dLastSaved.
        dLastUpdated = #1/1/1900#
        If mnSymbolType = enuSymbolType.AT_INDEX Then               'HACK 10/30/2006
            Exit Sub
        End If

        ' Without a loader the sub exits before ProcessDP, so oDP is left exactly as it was
        ' passed in.
        Dim oImpl As INSLoadSave = goDataServer.goRTLoadSave()
        If oImpl Is Nothing Then Exit Sub

        ' Option Compare Text makes this StrComp case-insensitive, so any casing of the name
        ' suppresses the progress message.
        If StrComp(msDataSource, "Nirvana") <> 0 Then
            goProcess.ProcessMajor = TL("%1: Loading Data...", msSymbol)
        End If

        ' Falls back to AllRecs when no profile object exists.
        nProfileMode = enuProfileMode.AllRecs                         'FIX 242
        If Not goProfile Is Nothing Then                              'FIX 242
            nProfileMode = goProfile.ProfileMode                     'dCF2 bug fix
        End If

        nNumExtraRecs = oImpl.LoadData(msSymbol, _
                                   msCountry, _
                                   msExchange, _
                                   mnSymbolType, _
                                   msDataPath, _
                                   nProfileMode, _
                                   nNumRecsToLoad, _
                                   dMakeDate, _
                                   nPeriodicity, _
                                   nCompression, _
                                   dReturnedDateTime, _
                                   afReturnedOpen, _
                                   afReturnedHigh, _
                                   afReturnedLow, _
                                   afReturnedClose, _
                                   afReturnedVolume, _
                                   afReturnedOpenInt, _
                                   dLastUpdated)

        'Load data from smaller periodicity if there was no data from load data for test profiles
        If goWorld.IsTestProfile Then
            If nPeriodicity = enuPeriodicity.EndOfDay Then
                nPeriodicity = enuPeriodicity.Intraday
                nCompression = 30
            End If
            nLowerPeriodicity = nPeriodicity
            nLowerCompression = nCompression

            ' The loop stops when a load returns records, when the lower periodicity is
            ' Unknown, or when no lower series is left: a weekly request after its daily load,
            ' any other after compression 1.
            Do While nNumExtraRecs = 0 And nLowerPeriodicity <> enuPeriodicity.Unknown And Not (nPeriodicity = enuPeriodicity.Intraday And nLowerCompression = 1)
                If nPeriodicity = enuPeriodicity.EndOfWeek Then
                    If nLowerPeriodicity = enuPeriodicity.EndOfDay Then Exit Do
                    nLowerPeriodicity = enuPeriodicity.EndOfDay
                Else
                    If nLowerCompression = 1 Then Exit Do
                    ' Stops when the computed compression equals the requested one, so the
                    ' first pass never reloads the series that already came back empty.
                    nLowerCompression = CalcLowerCompression(nLowerCompression)
                    If nLowerCompression = nCompression Then Exit Do
                End If
                nNumExtraRecs = oImpl.LoadData(msSymbol, _
                                               msCountry, _
                                               msExchange, _
                                               mnSymbolType, _
                                               msDataPath, _
                                               goWorld.ProfileMode, _
                                               -1, _
                                               dMakeDate, _
                                               nLowerPeriodicity, _
                                               nLowerCompression, _
                                               dReturnedDateTime, _
                                               afReturnedOpen, _
                                               afReturnedHigh, _
                                               afReturnedLow, _
                                               afReturnedClose, _
                                               afReturnedVolume, _
                                               afReturnedOpenInt, _
                                               dLastUpdated)
            Loop
        End If

        'Assign Data
        If nNumExtraRecs > 0 Then
            ' The factor comes from the close at index nNumExtraRecs - 1, the last loaded
            ' record. Pruning removes only leading records, so adjusting before pruning gives
            ' the same factor.
            Call AdjustDPDataWithPriceModifier(True, _
                                                 0, _
                                                 nNumExtraRecs, _
                                                 afReturnedOpen, _
                                                 afReturnedHigh, _
                                                 afReturnedLow, _
                                                 afReturnedClose)

            'Find the appropriate start index
            If goWorld.IsTestProfile Then
                ' Test profiles keep every loaded record, whatever dStartDate is.
                nStartRec = 0
            ElseIf dReturnedDateTime(nNumExtraRecs - 1) < dStartDate Then
                ' When even the last record is earlier than dStartDate, setting the start to
                ' the count makes the pruning below discard every record.
                nStartRec = nNumExtraRecs
            Else
                nStartRec = BinarySearchDate(dReturnedDateTime, nNumExtraRecs, dStartDate, True)
            End If
            If nStartRec > 0 Then
                bDirty = True
                ' For example, 500 loaded records with a start index of 120 leave 380 records.
                ' These are shifted down to indices 0..379 and the arrays are resized to upper
                ' bound 379.
                nNumExtraRecs = nNumExtraRecs - nStartRec
                'Prune old unneeded data, up to the start date
                For nIndex = 0 To nNumExtraRecs - 1
                    dReturnedDateTime(nIndex) = dReturnedDateTime(nIndex + nStartRec)
                    afReturnedOpen(nIndex) = afReturnedOpen(nIndex + nStartRec)
                    afReturnedHigh(nIndex) = afReturnedHigh(nIndex + nStartRec)
                    afReturnedLow(nIndex) = afReturnedLow(nIndex + nStartRec)
                    afReturnedClose(nIndex) = afReturnedClose(nIndex + nStartRec)
                    afReturnedVolume(nIndex) = afReturnedVolume(nIndex + nStartRec)
                    afReturnedOpenInt(nIndex) = afReturnedOpenInt(nIndex + nStartRec)
                Next

                ' With zero records left, the arrays keep one stale element at index 0. The
                ' count stays 0, so AddBarsToDP is not called.
                nStartRec = CInt(IIf(nNumExtraRecs > 0, nNumExtraRecs - 1, 0))
                ReDim Preserve dReturnedDateTime(nStartRec)
                ReDim Preserve afReturnedOpen(nStartRec)
                ReDim Preserve afReturnedHigh(nStartRec)
                ReDim Preserve afReturnedLow(nStartRec)
                ReDim Preserve afReturnedClose(nStartRec)
                ReDim Preserve afReturnedVolume(nStartRec)
                ReDim Preserve afReturnedOpenInt(nStartRec)
            End If

            If nNumExtraRecs > 0 Then
                oDP.AddBarsToDP(nNumExtraRecs, _
                                afReturnedOpen, _
                                afReturnedHigh, _
                                afReturnedLow, _
                                afReturnedClose, _
                                afReturnedVolume, _
                                dReturnedDateTime, _
                                afReturnedOpenInt)
            End If
        End If

        'Process Data and DataMode changes
        oDP.ProcessDP(True, False, 0, gbTraceData)

        'Reduce data to the required data range
        If oDP.ReduceData(nNumRecsToLoad) Then
            ' ProcessDP runs a second time only when ReduceData reports that it removed
            ' records.
            oDP.ProcessDP(False, False, 0, gbTraceData)
        End If
    End Sub

#End Region

#Region " AdjustDPDataWithPriceModifier "
    ''' <summary>
    ''' nNumRec is an exclusive end index, not a count from nStartRec. The factor is always
    ''' taken from the close at nNumRec - 1, and volume is never scaled.
    ''' </summary>
    Private Sub AdjustDPDataWithPriceModifier(ByVal bSaved As Boolean, ByVal nStartRec As Integer, ByVal nNumRec As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single)
        Dim nIndex As Integer
        Dim fFactor As Single

        If nNumRec <= 0 Then Exit Sub

        If bSaved Then
            fFactor = CheckPriceAdjustment_Saved(afClose(nNumRec - 1))
        Else
            fFactor = CheckPriceAdjustment_DataFeed(afClose(nNumRec - 1))
        End If

        ' A factor of 0 or 1 leaves prices untouched.
        If fFactor = 0.0# Then Exit Sub
        If fFactor = 1.0# Then Exit Sub

        'Create the adjusted data for this timeframe, if required.
        'The adjustement data from the data server should be adjusted with the latest price
        'So we need to adjust the original price by the quarterly price increase
        For nIndex = nStartRec To nNumRec - 1
            ' For example, a factor of 1.02 turns a close of 50.00 into 51.00.
            afOpen(nIndex) = CSng(afOpen(nIndex) * fFactor)
            afHigh(nIndex) = CSng(afHigh(nIndex) * fFactor)
            afLow(nIndex) = CSng(afLow(nIndex) * fFactor)
            afClose(nIndex) = CSng(afClose(nIndex) * fFactor)
        Next
    End Sub
#End Region

#Region " Price Modifier"
    ''' <summary>
    ''' With bCalculateFactor set, the data-feed modifier is computed first if it is still 0. A
    ''' modifier of 0 or 1 returns the price unchanged.
    ''' </summary>
    Private Function AdjustPrice(ByVal fPrice As Double, ByVal bCalculateFactor As Boolean) As Double
        If bCalculateFactor Then
            Call CheckPriceAdjustment_DataFeed(fPrice)
        End If
        If mfPriceModifier = 0.0# Then Return fPrice
        If mfPriceModifier = 1.0# Then Return fPrice
        Return fPrice * mfPriceModifier
    End Function

    Private Function CheckPriceAdjustment_Saved(ByVal fClose As Double) As Single
        ' 0 means "not yet computed". Only mutual funds get a computed factor; every other
        ' type is fixed at 1. If the computation returns 0, it is repeated on every call.
        If mfSavedPriceModifier = 0 Then
            If mnSymbolType = enuSymbolType.MUTUAL_FUND Then
                mfSavedPriceModifier = CheckPriceAdjustment(fClose)  'Check quarterly price increase
            Else
                mfSavedPriceModifier = 1.0#
            End If
        End If
        Return mfSavedPriceModifier
    End Function

    Private Function CheckPriceAdjustment_DataFeed(ByVal fClose As Double) As Single
        ' Unlike the saved modifier, this one is computed for every symbol type. A result of 0
        ' is recomputed on the next call.
        If mfPriceModifier = 0 Then
            mfPriceModifier = CheckPriceAdjustment(fClose)  'Check quarterly price increase
        End If
        Return mfPriceModifier
    End Function

    Private Function CheckPriceAdjustment(ByVal fClose As Double) As Single
        Dim oSymbol As INSSymbol
        Dim oMFInfo As CProfitData
        Dim oTradePeriodPC As INSTradePeriodPC
        Dim fPriceReturn As Single

        ' Mutual funds compare the symbol's TypicalPrice with the given close through
        ' CProfitData. Other types take PriceModifier from the EndOfDay/1 trade period.
        If mnSymbolType = enuSymbolType.MUTUAL_FUND Then
            oSymbol = New CSymbol
            oSymbol.Initialize(msSymbol, msCountry, msExchange, mnSymbolType)

            'Check for new price and adjust profit data
            oMFInfo = New CProfitData
            fPriceReturn = oMFInfo.CalculatePriceAdjustment(oSymbol.TypicalPrice, CSng(fClose))
            ' The CSymbol is disposed here, but only on the mutual-fund path.
            oSymbol.Dispose()
        Else
            oTradePeriodPC = goTradePeriodMgr.GetReference(msSymbol, msCountry, msExchange, enuPeriodicity.EndOfDay, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
            fPriceReturn = CSng(oTradePeriodPC.PriceModifier)
        End If

        Return fPriceReturn
    End Function
#End Region
#Region " DP Routines "

    Public Sub CreateEmptyDPs()
        Dim nIndex As Integer
        Dim strStackInfo As String = String.Empty

        Try
            For nIndex = 0 To mnPCCount - 1
                ' This creates any missing DP. The returned start index is not needed here.
                ValidateDP(nIndex, 0, DataNow)
            Next

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strStackInfo)
            ' The When filter runs before the stack unwinds, which is when
            ' Marshal.GetExceptionPointers still describes the failing exception. Exceptions
            ' the filter rejects are not caught here.
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & _
                strStackInfo, False)
        End Try
    End Sub

    '**************************************************************************************
    'Name:   ValidateDP
    'Inputs:  nNumRecs - The number of records added into the Index data point from the holding arrays
    '         dStartDate - The desired start date of the Index datapoint after validating.
    '         nIndex - The index id of the Periodicity Compression Information
    '
    'Outputs: nReturnIndex - The start index into the datapoint that resulted from validating.
    'Effects: The CDP object is created if it does not exist yet
    '**************************************************************************************
    Private Function ValidateDP(ByVal nIndex As Integer, ByVal nNumRecs As Integer, ByVal dStartDate As Date) As Integer
        ' Returns the first index in the existing DP that is not earlier than dStartDate, so
        ' callers can skip bars they already hold. A new or empty DP returns 0.
        Dim nReturnIndex As Integer
        Dim nResult As Integer
        Dim adStartDateTime() As Date

        With maryPCS(nIndex)
            If .oDP Is Nothing Then
                .oDP = New CDP
                InitializeDP(.oDP, .Periodicity, .Compression)
                nReturnIndex = 0
            ElseIf .oDP.NumRec <= 0 Then
                nReturnIndex = 0
            Else
                'Get rid of the overlapping bars that we already have
                nResult = .oDP.FindRecordByDate(dStartDate)
                ' A negative result, meaning no match, starts from 0.
                If nResult < 0 Then
                    nReturnIndex = 0
                Else
                    adStartDateTime = .oDP.ArrDate
                    ' For example, if index 4 holds 10:00 and dStartDate is 10:05, the
                    ' function returns 5.
                    If dStartDate > adStartDateTime(nResult) Then
                        nResult = nResult + 1
                    End If
                    nReturnIndex = nResult
                End If
            End If

        End With

        Return nReturnIndex

    End Function

    '**************************************************************************************
    'Name:  UpdateDPWithBars
    'Inputs:  nIndex - the index of the periodicity compression info
    '         nNumRecs - the number of records to add from the end of the holding arrays.
    '         nStartRec - the record that contains the first record to add.
    'Effects: if there are bars to add, the record count is updated from the holding arrays
    '**************************************************************************************
    Private Function UpdateDPWithBars(ByVal nIndex As Integer, _
                                      ByVal nNumRecs As Integer, _
                                      ByVal nStartRec As Integer, _
                                      ByRef adDateTime() As Date, _
                                      ByRef afOpen() As Single, _
                                      ByRef afHigh() As Single, _
                                      ByRef afLow() As Single, _
                                      ByRef afClose() As Single, _
                                      ByRef afVolume() As Single, _
                                      ByRef afOpenInt() As Single) As Integer

        Dim dDateTime As Date
        Dim oDP As CDP
        Dim nBarsAdded As Integer

        With maryPCS(nIndex)
            ' dRequested is stamped on every call, even when no bars are added.
            .dRequested = Now
            oDP = .oDP

            ' Requires .oDP to exist already, for example after ValidateDP. Only the first
            ' incoming bar is compared with the DP's last bar.
            If nNumRecs > 0 And oDP.NumRec > 0 Then
                ' Daily and longer bars are date-adjusted by the trade period before
                ' comparing; Intraday and Tick bars are compared as given.
                If Not .Periodicity = enuPeriodicity.Intraday And Not .Periodicity = enuPeriodicity.Tick Then
                    .oTradePeriodPC.AdjustDailyDate(adDateTime(0), False, dDateTime)
                Else
                    dDateTime = adDateTime(0)
                End If
                ' Deleting the matching last bar lets the incoming bar replace it rather than
                ' duplicate it.
                If dDateTime = oDP.Date(oDP.NumRec - 1) Then
                    oDP.DeleteData(oDP.NumRec - 1)
                End If
            ElseIf oDP.NumRec = 0 Then
                'THere is no data available
                If Not .InitialDataLoaded Then
                    .InitialDataLoaded = True
                End If
            End If

            nBarsAdded = oDP.AddBarsToDP(nNumRecs, afOpen, afHigh, afLow, afClose, afVolume, adDateTime, afOpenInt)
        End With

        Return nBarsAdded

    End Function

    '**************************************************************************************
    'Name:  SaveDP
    'Inputs: oDP - the datapoint to save
    '
    'Effects: the data for the IndexDP is written to disk
    '**************************************************************************************
    Private Sub SaveDP(ByVal oDP As IOTDP, _
                       ByVal nPeriodicity As enuPeriodicity, _
                       ByVal nCompression As Short, _
                       ByVal nNumBars As Integer)

        Dim nNumBarsToSave As Integer
        Dim oImpl As INSLoadSave

        If mnSymbolType = enuSymbolType.AT_INDEX Then Exit Sub                                            'HACK 10/30/2006

        nNumBarsToSave = nNumBars
        ' The save count is raised to at least MaxBarsSaved. For example, with a limit of
        ' 5000, a request for 300 becomes 5000, while 8000 stays 8000.
        If nNumBarsToSave < goDataServer.MaxBarsSaved() Then
            nNumBarsToSave = goDataServer.MaxBarsSaved()
        End If
        oImpl = goDataServer.goRTLoadSave
        If oImpl IsNot Nothing And oDP.NumRec > 0 Then
            ' A read-only loader skips the save. All oDP.NumRec records are passed, always
            ' under CurrentProfile.
            If Not oImpl.ReadOnly Then
                oImpl.SaveData(msSymbol, msCountry, msExchange, mnSymbolType, msSymbol, msDataPath, enuProfileMode.CurrentProfile, nPeriodicity, nCompression, False, oDP.NumRec, oDP.ArrDate, oDP.ArrOpen, oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, oDP.ArrVolume, oDP.ArrOpenInt, nNumBarsToSave)
            End If
        End If
    End Sub
#End Region

#Region " CreateDP_RT "
    '**************************************************************************************
    'Name:   CreateDP_RT
    '**************************************************************************************
    Private Sub CreateDP_RT(ByVal nIndex As Integer)
        Dim bDataDirty As Boolean
        Dim dNow As Date
        Dim dStartDate As Date
        Dim dDebugStartDate As Date

        With maryPCS(nIndex)
            dNow = DataNow()
            ' This start date lies MinRecs bars before now.
            dStartDate = .oTradePeriodPC.DateBarsAfter(dNow, 0 - CInt(.MinRecs))

            'Load the saved Data  -- marks the datapoint dirty if no data is loaded
            LoadRTData(.Periodicity, .Compression, dStartDate, CInt(.MinRecs), .oDP, bDataDirty, .dLastSaved)

            ' bDataDirty is True only when LoadRTData dropped leading records older than
            ' dStartDate.
            .bDataSavedUpToDate = Not bDataDirty

            'Reset the datapoint if it not equal to the dates that we want or not in the TradePeriod.
            If .oDP.NumRec > 0 Then
                ' Test profiles keep loaded data even when its last bar is before dStartDate.
                If Not goWorld.IsTestProfile Then
                    If .oDP.Date(.oDP.NumRec - 1) < dStartDate Then
                        'The start date is before the start of the datapoint.
                        'This Datapoint should be flushed
                        .oDP = New CDP
                        InitializeDP(.oDP, .Periodicity, .Compression)
                    End If
                End If
            Else
                'The datapoint has no records
                'This Datapoint should be flushed
                .oDP = New CDP
                InitializeDP(.oDP, .Periodicity, .Compression)
            End If

            If .oDP Is Nothing Then
                .oDP = New CDP
                InitializeDP(.oDP, .Periodicity, .Compression)
            End If

            ' Pending decides whether the DP is processed again later.
            If .oDP.NumRec <= 0 Then
                'NO Data available yet. Mark the DP to be processed again later
                .DataLoadIsPending = True
            ElseIf Not goSecurity.AuthorizedRT Then
                'If the DP has the last saved quote.
                'then we don't need to process it again
                If .oDP.Date(.oDP.NumRec - 1) >= .oTradePeriodPC.MakeTradeDate(dNow) Then
                    'we already have this data
                    .DataLoadIsPending = False
                End If
            Else
                ' Here the start is one bar later than the load start, MinRecs - 1 bars back.
                dStartDate = .oTradePeriodPC.DateBarsAfter(dNow, 0 - CInt(.MinRecs) + 1)
                dDebugStartDate = dStartDate
                Dim dTargetEndDate As Date
                ' Intraday allows 15 minutes beyond now; other periodicities end at the
                ' current trade date.
                dTargetEndDate = IIf(.Periodicity = enuPeriodicity.Intraday, dNow.AddMinutes(15), .oTradePeriodPC.MakeTradeDate(dNow))
                If .dLastSaved <> #1/1/1900# Then
                    ' Once data has been saved, the start date is derived from the last bar
                    ' and the last save time instead.
                    dStartDate = AdjustStartDate(.oDP.Date(.oDP.NumRec - 1), .dLastSaved, .oTradePeriodPC)
                End If
                ' The DP stays pending while the next wanted bar is not later than the target
                ' end.
                .DataLoadIsPending = dStartDate <= dTargetEndDate
                If Not .DataLoadIsPending Then
                    TraceInfo("{0}:{1} {2}/{3}: CreateDP_RT - Saved data up-to-date. Now={4}, StartDate={5}, StartDateAdjusted={6}, LastSaved={7}", msExchange, msSymbol, CInt(.Periodicity), .Compression, dNow, dDebugStartDate, dStartDate, .dLastSaved)
                End If
            End If
            AttachTrendLineToDP(.oDP)
            ' InitialDataLoaded is set before listeners are told, so they see the DP as
            ' loaded.
            .InitialDataLoaded = True

            Dim oNotify As IOTDataNotify
            For Each oNotify In mcolNotify
                ' Nothing entries in the listener collection are skipped.
                If Not oNotify Is Nothing Then
                    Call oNotify.NotifyChange(Me, enuDataChangedType.LATEST_BARS_AVAILABLE, .Periodicity, .Compression)
                End If
            Next
        End With

    End Sub
#End Region

#Region " Create EOD from LoadOTDataFast"
    Private Sub CreateDP_EOD(ByVal nIndex As Integer)
        ' Only non-intraday, non-tick periodicities are built here.
        If maryPCS(nIndex).Periodicity = enuPeriodicity.Intraday Then
            Exit Sub
        End If
        If maryPCS(nIndex).Periodicity = enuPeriodicity.Tick Then
            Exit Sub
        End If

        ' goDataSymbolObject is shared, so it is reset and refilled for this symbol before
        ' every use.
        goDataSymbolObject.Reset()
        goDataSymbolObject.SymType = mnSymbolType
        goDataSymbolObject.Symbol = msSymbol

        With maryPCS(nIndex)
            Dim bLoadedFromDataBase As Boolean
            Dim dEndDate As Date
            Dim dStartDate As Date
            Dim dDPStartDate As Date
            Dim fDPClose As Single
            Dim fDPHigh As Single
            Dim fDPLow As Single
            Dim fDPOpen As Single
            Dim fDPVolume As Single
            Dim nNumRecs As Integer
            Dim oDPTemp As CDP
            Dim oNotify As IOTDataNotify

            ' Only the first call in this object loads through LoadOTDataNET. Later calls
            ' reuse the existing DP, and an empty DP is filled from the EndOfDay/1 DP.
            If mbCallLoadOTData = False Then
                'Some field values are not loaded in non code box mode in load symbol. Need to load the data from the 
                'symbol file if dealing with spot. 4/9/2008
                If goGlobals.Mode <> enuMode.CodeGee AndAlso goGlobals.OnDemand AndAlso Len(goDataSymbolObject.PathName) = 0 Then
                    goDataServer.SetGlobalSymbol(msSymbol, mnSymbolType)
                End If

                'For EOD the enddate is 0 so LoadOTData will return the most recent bar always
                dEndDate = .oTradePeriodPC.MakeTradeDate(DataNow)
                oDPTemp = CType(goOTProcessCallback.LoadOTDataNET(goDataSymbolObject, dEndDate, _
                    -1, .Periodicity, .Compression, bLoadedFromDataBase, dDPStartDate), CDP)

                If oDPTemp Is Nothing Then
                    ' A failed load still leaves an initialized, empty DP, so the code below
                    ' never sees Nothing.
                    .oDP = New CDP

                    .oDP.Initialize(msSymbol, _
                                    msCountry, _
                                    msExchange, _
                                    mnSymbolType, _
                                    0, _
                                    .Periodicity, .Compression, _
                                    .oTradePeriodPC, _
                                    New CDPMgr, _
                                    Nothing, _
                                    Nothing)
                Else
                    mbAdjustNumRec = bLoadedFromDataBase
                    mdStartDate = dDPStartDate
                    If .Periodicity = enuPeriodicity.EndOfDay Then
                        .oDP = oDPTemp
                    Else
                        'Changing the order of the function calls enables the number of records adjustment
                        'to work in building the weekly datapoint for RT at startup 10/8/2008
                        SetWeeklyDPFromLoadOTData(oDPTemp, .oDP)
                        ' SetWeeklyDPFields exits on an empty DP, so the bars have to be
                        ' copied in first. This path requires .oDP to exist already.
                        SetWeeklyDPFields(.oDP, .oDP.GetDPMgr, goDataSymbolObject, _
                            bLoadedFromDataBase, dDPStartDate)
                    End If
                End If

                .oDP.Name = msName
                .oDP.Group = msGroup

                ' Set after the first load, so the next periodicity takes the branch below.
                mbCallLoadOTData = True

                nNumRecs = .oDP.NumRec
                If nNumRecs > 0 Then
                    dDPStartDate = .oDP.Date(nNumRecs - 1)
                    dStartDate = goDataSymbolObject.GetFieldDate("Updated")
                    ' Moves the symbol's Updated field forward to the last bar's date, never
                    ' back.
                    If dDPStartDate > dStartDate Then
                        goDataSymbolObject.SetField("Updated", dDPStartDate)
                    ElseIf (dDPStartDate = dStartDate) Then
                        fDPOpen = .oDP.Open(nNumRecs - 1)
                        fDPHigh = .oDP.High(nNumRecs - 1)
                        fDPLow = .oDP.Low(nNumRecs - 1)
                        fDPClose = .oDP.Close(nNumRecs - 1)
                        fDPVolume = .oDP.Volume(nNumRecs - 1)
                        If (fDPOpen <> goDataSymbolObject.GetFieldSingle("Open") Or _
                            fDPHigh <> goDataSymbolObject.GetFieldSingle("High") Or _
                            fDPLow <> goDataSymbolObject.GetFieldSingle("Low") Or _
                            fDPClose <> goDataSymbolObject.GetFieldSingle("Close") Or _
                            fDPVolume <> goDataSymbolObject.GetFieldSingle("Volume")) Then
                            goDataSymbolObject.SetField("Updated", goGlobals.OT_Now)
                        End If
                    End If
                End If
            Else
                If .oDP Is Nothing Then
                    .oDP = New CDP

                    .oDP.Initialize(msSymbol, _
                                    msCountry, _
                                    msExchange, _
                                    mnSymbolType, _
                                    0, _
                                    .Periodicity, .Compression, _
                                    .oTradePeriodPC, _
                                    New CDPMgr, _
                                    Nothing, _
                                    Nothing)
                End If

                If .oDP.NumRec = 0 Then
                    SetWeeklyDPByDPW(.oDP)
                End If

                .oDP.Name = msName
                .oDP.Group = msGroup
            End If

            .DataLoadIsPending = False
            .InitialDataLoaded = True

            ' GetPreviousCloseDate returns Nothing, which is #12:00:00 AM#, when no close
            ' after 1970 can be found.
            dEndDate = GetPreviousCloseDate(goGlobals.OT_Now, .oTradePeriodPC)
            ' Data counts as outdated when no previous close is known, when Updated is before
            ' that close, or when the DP has no records.
            .DataOutdated = (dEndDate = #12:00:00 AM# Or goDataSymbolObject.GetFieldDate("Updated") < dEndDate Or (Not .oDP Is Nothing AndAlso .oDP.NumRec = 0))

            For Each oNotify In mcolNotify
                If Not oNotify Is Nothing Then
                    Call oNotify.NotifyChange(Me, enuDataChangedType.LATEST_BARS_AVAILABLE, .Periodicity, .Compression)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Sets the symbol's Start and End fields from the DP, adds profit data, and optionally
    ''' trims the DP to dStartDate. It does nothing on an empty DP or a symbol mismatch.
    ''' </summary>
    Private Sub SetWeeklyDPFields(ByRef oDp As CDP, ByVal oDPMgr As IOTDPMgr, ByVal oSymbol As CSymbol, ByVal bAdjustNumRec As Boolean, ByVal dStartDate As Date)
        Dim nNumRecs As Integer
        Dim dDPStartDate As Date
        Dim dDPEndDate As Date

        nNumRecs = oDp.NumRec
        If nNumRecs = 0 Then Exit Sub

        ' Option Compare Text makes this comparison case-insensitive.
        If StrComp(oSymbol.Symbol, oDp.Symbol) <> 0 Then
            Call Log("Symbols don't match for DP and Symbol object")
            Exit Sub
        End If

        If nNumRecs > 0 Then
            dDPStartDate = oDp.Date(0)
            ' Only the date part is kept; a bar stamped 16:00 is stored as midnight of the
            ' same day.
            dDPStartDate = DateSerial(Year(dDPStartDate), Month(dDPStartDate), Day(dDPStartDate))

            dDPEndDate = oDp.Date(nNumRecs - 1)
            dDPEndDate = DateSerial(Year(dDPEndDate), Month(dDPEndDate), Day(dDPEndDate))
        End If

        ' nNumRecs is always positive here, so the IIf always picks the computed dates.
        oSymbol.SetField("Start", IIf(nNumRecs > 0, dDPStartDate, Nothing))
        oSymbol.SetField("End", IIf(nNumRecs > 0, dDPEndDate, Nothing))

        'The returned dp do not have the EPS data and analysts estimate populated
        '(This data is not yet required by the Gainer since they are on EOD data)
        'Add this data into the DP and save the weekly data for data RT startup optimization.
        If nNumRecs > 0 Then
            ' Profit data is added before the optional trim.
            Call SetDPWithProfitDataNET(False, oDp, oSymbol.SymType, oDp.TradePeriodPC, oDPMgr)

            If bAdjustNumRec Then
                Call AdjustDPStartDate(oDp, dStartDate)
            End If
        End If

    End Sub
    Private Sub AdjustDPStartDate(ByRef oDP As CDP, ByVal dStartDate As Date)
        ' ProcessDP runs only when records were actually removed.
        If oDP.ReduceDataByStartDate(dStartDate) Then
            'Process Data and DataMode changes
            oDP.ProcessDP(True, True, 0, False)
        End If
    End Sub

    Private Sub SetWeeklyDPFromLoadOTData(ByVal oDPD As CDP, ByRef oDPW As CDP)
        ' An empty source copies nothing, and then seasonality and COT data are not copied
        ' either.
        If oDPD.NumRec > 0 Then
            oDPW.AddBarsToDP(oDPD.NumRec, _
                                 oDPD.ArrOpen, _
                                 oDPD.ArrHigh, _
                                 oDPD.ArrLow, _
                                 oDPD.ArrClose, _
                                 oDPD.ArrVolume, _
                                 oDPD.ArrDate, _
                                 oDPD.ArrOpenInt)
            oDPW.SetSeasonalityData(oDPD.SeasonalityData)
            oDPW.SetCOTCmdtyData(oDPD.COTCmdtyData)
        End If
    End Sub

    Private Sub SetWeeklyDPByDPW(ByRef oDPW As CDP)
        Dim nIndex As Integer
        Dim oDPDaily As CDP

        ' Requires the EndOfDay/1 entry and its DP to exist; a Nothing DP throws on NumRec.
        nIndex = PCRecord(enuPeriodicity.EndOfDay, 1, 0)
        oDPDaily = maryPCS(nIndex).oDP
        SetWeeklyDPFromLoadOTData(oDPDaily, oDPW)
    End Sub

    Private Sub SetWeeklyDPByDPD(ByVal oDPD As CDP)
        Dim nIndex As Integer
        Dim oDPWeekly As CDP
        ' Pushes the given daily DP's bars into the EndOfWeek/1 DP, which must already exist.
        nIndex = PCRecord(enuPeriodicity.EndOfWeek, 1, 0)
        oDPWeekly = maryPCS(nIndex).oDP
        SetWeeklyDPFromLoadOTData(oDPD, oDPWeekly)
    End Sub

    ''' <summary>
    ''' Returns the last session close at or before dStartDate. Any intermediate date before
    ''' 1/2/1970 returns Nothing.
    ''' </summary>
    Private Function GetPreviousCloseDate(ByVal dStartDate As Date, ByVal oTradePeriodPC As INSTradePeriodPC) As Date
        Dim dTempOpenDate As Date
        Dim dTempCloseDate As Date

        'Identify the previous close prior to the current RT time.
        If dStartDate < #1/2/1970# Then Return Nothing
        dTempOpenDate = oTradePeriodPC.MakeOpenDate(dStartDate)
        If dTempOpenDate < #1/2/1970# Then Return Nothing

        dTempCloseDate = oTradePeriodPC.MakeCloseDate(dTempOpenDate)
        If dTempCloseDate < #1/2/1970# Then Return Nothing

        ' A close later than dStartDate means the session has not closed yet, so the previous
        ' trade date's close is used. For example, at 11:00 during a session closing at 16:00,
        ' the result is the previous day's 16:00; at 17:00 it is today's 16:00.
        If dTempCloseDate > dStartDate Then
            dTempCloseDate = oTradePeriodPC.MakeCloseDate(oTradePeriodPC.PrevTradeDate(dTempOpenDate))
            If dTempCloseDate < #1/2/1970# Then Return Nothing
        End If
        Return dTempCloseDate

    End Function
#End Region

End Class
