' Keeps one symbol's bar series as eight parallel arrays (date, TBO, open, high, low, close,
' volume, open interest), of which the first mlNumRec entries are in use, and serves them, record
' lookups and cached calculations through COTDPBase and the COM class interface. Bars arrive
' through AddBar, SetPriceArr, AddBarsToDP (after AdjustData) or ProcessTicks. ProcessDP then
' recomputes dates and TBO numbers from the trade period, drops invalid or out-of-order records,
' clips price spikes and reruns every calculation held in mcolCalculations. Most array and cache
' access goes through one ReaderWriterLock, which nested private helpers take again on the same
' thread. Most members log exceptions accepted by FilterNativeException and then return their
' type's default, and the Shared CreateSpreadDP and CreateCCDP build new instances by combining
' other series.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports System.Runtime.InteropServices

Imports ObroVia
Imports OTVBA2009
Imports BradaTia

Imports OTIndi2009
Imports OTGraph2009



'------------------------------'
' PROGID: OTVotingEngine2009.CDP
'------------------------------'

<Microsoft.VisualBasic.ComClass("CB770BF0-7594-4C46-8A32-0861B74DD648", "EC3002D5-7D59-483D-B92A-786D6B09C18B")> Public Class CDP
    Inherits COTDPBase
    Implements IDisposable


    ''' <summary>
    ''' One second expressed in days, the unit of the OLE Automation values that
    ''' FindDateBinarySearch compares through ToOADate.
    ''' </summary>
    Private Const DATE_SECOND As Double = 1 / 86400
    ''' <summary>
    ''' Half a second in days; FindDateBinarySearch treats two dates closer than this as equal, so a
    ''' search for 10:00:00.3 finds a record stamped 10:00:00.
    ''' </summary>
    Private Const DATE_EPSILON As Double = 0.5 * DATE_SECOND


    ''' <summary>
    ''' Fraction used by FilterData: a price is out of range when it is above the previous high
    ''' times 1.5 or below the previous low times 0.5, so a previous high of 100 and low of 90 give
    ''' limits of 150 and 45.
    ''' </summary>
    Private Const RANGELIMIT As Single = 0.5

    ''' <summary>
    ''' Milliseconds each lock acquisition waits; when the wait runs out ReaderWriterLock throws
    ''' ApplicationException, which then meets the surrounding catch filter.
    ''' </summary>
    Private Const TIMEOUT As Integer = 10000

    ''' <summary>
    ''' Operator codes for CreateSpreadDP's nOperator, matching the numbers noted beside its cases.
    ''' A code its Select Case does not list, such as SPREAD_OP_NONE, leaves the price variables as
    ''' they were, so SetPrice writes whatever they last held.
    ''' </summary>
    Private Const SPREAD_OP_NONE As Integer = 0
    Private Const SPREAD_OP_ADDAB As Integer = 1
    Private Const SPREAD_OP_SUBAB As Integer = 2
    Private Const SPREAD_OP_SUBBA As Integer = 3
    Private Const SPREAD_OP_MULTAB As Integer = 4
    Private Const SPREAD_OP_DIVAB As Integer = 5
    Private Const SPREAD_OP_DIVBA As Integer = 6

    ''' <summary>
    ''' Starting capacity of the series CreateCCDP builds; it doubles whenever the output index
    ''' reaches it and is trimmed to the real count at the end.
    ''' </summary>
    Private Const DEF_CC_DP_SIZE As Integer = 200


    ''' <summary>
    ''' Identity of the series, set by Initialize and replaced by SetSymbol; GetDPEx compares
    ''' requests against these, ignoring case for the strings.
    ''' </summary>
    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    ''' <summary>
    ''' Custom, Spread and Complex symbol types take their tick size from mdTickSize; every other
    ''' type asks the trade period.
    ''' </summary>
    Private mnSymbolType As enuSymbolType
    Private mdTickSize As Double
    Private msName As String
    Private msGroup As String
    ''' <summary>
    ''' AddBarsToDP and ProcessTicks do nothing when this is -1 or 255 or when mnCompression is not
    ''' positive, and ConvertDateToTBO and ConvertTBOToDate put this value in place of a requested
    ''' -1 or 255.
    ''' </summary>
    Private mnPeriodicity As enuPeriodicity
    Private mnCompression As Short

    ''' <summary>
    ''' Trade period that validates dates, assigns TBO numbers, checks sessions and adjusts daily
    ''' dates for ProcessDP, AdjustData and ProcessTick; Initialize registers daily series with it
    ''' through SetDP.
    ''' </summary>
    Private moTradePeriodPC As INSTradePeriodPC
    ''' <summary>
    ''' Manager used to fetch other trade periods, other series, confirming symbols, list membership
    ''' and the symbol object.
    ''' </summary>
    Private moDPMgr As IOTDPMgr

    ''' <summary>
    ''' Data sources received through Initialize and passed unchanged to copies; UpdateCOTData,
    ''' SetCOTCmdtyData and SetSeasonalityData replace them later.
    ''' </summary>
    Private moCOTCmdtyData As CCOTCommodityDataBase
    Private moSeasonalityData As CSeasonalityBase
    ''' <summary>
    ''' Copy hands the same object to the new series.
    ''' </summary>
    Private moProfitData As IProfitData

    ''' <summary>
    ''' Result of CalculateOHLC, True until it is first computed; Dispose sets it back to True and
    ''' clears mbOHLCCalculated so the next OHLC read computes it again.
    ''' </summary>
    Private mbOHLC As Boolean = True
    Private mbOHLCCalculated As Boolean
    ''' <summary>
    ''' Raised by UpdateCOTData; the next GetDPCalculation call rebuilds its calculation instead of
    ''' returning the cached one. Every call that gets past type selection lowers it again, whatever
    ''' calculation type was asked for.
    ''' </summary>
    Private mbCOTUpdate As Boolean

    ''' <summary>
    ''' Capacity that AddBar allocates when the first bar arrives; later growth there is in steps of
    ''' 32 records.
    ''' </summary>
    Private mnInitialSize As Integer = 100

    'Concurrency issues
    Private moDataLock As New ReaderWriterLock

    'Arrays
    Private mlNumRec As Integer
    ''' <summary>
    ''' The eight arrays are parallel: index i in each one is the same record. Only indices 0 to
    ''' mlNumRec - 1 hold data, and the arrays may be longer because AddBar and AddBarsToDP allocate
    ''' ahead, so resizing goes through ResizeArrays, which changes all eight together.
    ''' </summary>
    Private mafOpen() As Single
    Private mafHigh() As Single
    Private mafLow() As Single
    Private mafClose() As Single
    Private mafVolume() As Single
    Private madDate() As Date
    Private mafOpenInt() As Single
    ''' <summary>
    ''' TBO numbers from the trade period; FindTBOBinarySearch needs them ascending across the used
    ''' records. The array is Nothing after SetPriceArr until AddBar, ProcessDP or SetArrTBO sets it
    ''' again.
    ''' </summary>
    Private malTBO() As Integer
    ''' <summary>
    ''' Open interest of the incoming bars while AddBarsToDP runs AdjustData, so it is compacted
    ''' with the other arrays. Nothing at other times.
    ''' </summary>
    Private mafAdjustOpenInt() As Single

    'Calculations cache
    Private mbDirty As Boolean
    ''' <summary>
    ''' Calculation objects keyed by their UniqueID; UpdateCalculations reruns them in UpdateOrder
    ''' order, and RemoveCalculations disposes the ones it drops.
    ''' </summary>
    Private mcolCalculations As New SortedList

    ''' <summary>
    ''' Swaps in new COT data and raises mbCOTUpdate; calculations already cached are not rerun
    ''' here, and only the next GetDPCalculation call rebuilds one.
    ''' </summary>
    Public Overrides Sub UpdateCOTData(ByVal oCOTData As CCOTCommodityDataBase)
        Const sPROC As String = "UpdateCOTData"
        Dim sTrace As String = String.Empty
        Try

            moCOTCmdtyData = oCOTData
            mbCOTUpdate = True

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            ' FilterNativeException, given the native exception pointers and sTrace, decides
            ' whether this catch runs, and sTrace then goes into the logged text; an exception it
            ' rejects propagates to the caller. A Function that takes this path returns its type's
            ' default value after logging.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one bar or, with bLastBar, refreshes the prices of the current last bar. The refresh
    ''' applies only when the last stored TBO equals lTBO and keeps the stored date; otherwise it is
    ''' dropped without notice. Appending stores date and TBO exactly as given. Neither path sets
    ''' mbDirty or reruns calculations, so cached calculations do not reflect the bar until
    ''' ProcessDP or UpdateCalculations runs.
    ''' </summary>
    Public Overrides Sub AddBar(ByVal dDate As Date, ByVal lTBO As Integer, ByVal fOpen As Single, _
                               ByVal fHigh As Single, ByVal fLow As Single, ByVal fClose As Single, _
                               ByVal fVolume As Single, ByVal fOpenInt As Single, ByVal bLastBar As Boolean)

        Const sPROC As String = "AddBar"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                ' After SetPriceArr the TBO array is Nothing; it is rebuilt zero-filled at the
                ' current count, so existing records carry TBO 0 until ProcessDP recomputes them.
                ' With no records this gives an empty array.
                If malTBO Is Nothing Then ReDim malTBO(mlNumRec - 1)

                If bLastBar Then
                    ' A refresh with no stored bar, or one whose TBO differs from the last bar's,
                    ' is ignored.
                    If mlNumRec = 0 Then Exit Sub                                       'RETURN
                    If malTBO(mlNumRec - 1) <> lTBO Then Exit Sub                       'RETURN
                Else
                    If mlNumRec > 0 Then
                        ' UBound is capacity minus one, so growth happens only when every slot is
                        ' used: with 100 slots the 101st bar sees mlNumRec 100 > 99 and resizes to
                        ' 132.
                        If mlNumRec > UBound(madDate) Then ResizeArrays(True, mlNumRec + 32)
                    Else
                        ' The first bar allocates fresh arrays of mnInitialSize without
                        ' preserving, replacing any empty arrays left behind, for example by
                        ' Dispose.
                        ResizeArrays(False, mnInitialSize)
                    End If

                    ' The count rises before the writes so that mlNumRec - 1 addresses the new
                    ' slot; the price writes below then serve both the append and the refresh
                    ' path.
                    mlNumRec = mlNumRec + 1
                    malTBO(mlNumRec - 1) = lTBO
                    madDate(mlNumRec - 1) = dDate
                End If

                mafOpen(mlNumRec - 1) = fOpen
                mafHigh(mlNumRec - 1) = fHigh
                mafLow(mlNumRec - 1) = fLow
                mafClose(mlNumRec - 1) = fClose
                mafVolume(mlNumRec - 1) = fVolume
                mafOpenInt(mlNumRec - 1) = fOpenInt

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Registers the calculation under its UniqueID and calculates it at once over all records
    ''' while the writer lock is held; ReaderWriterLock lets the same thread take reader locks
    ''' inside, so the calculation can read this series back through its locked members.
    ''' SortedList.Add rejects a UniqueID already present with ArgumentException before Calculate
    ''' runs.
    ''' </summary>
    Public Overrides Sub AddCalculation(ByVal oCalculation As CCalculationsBase)
        Const sPROC As String = "AddCalculation"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                mcolCalculations.Add(oCalculation.UniqueID, oCalculation)
                oCalculation.Calculate(Me)

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Returns a copy of the whole backing array, so its length is the capacity, which can be more
    ''' than NumRec when room was allocated ahead; only the first NumRec entries are records.
    ''' Nothing when the series never had arrays. Changes to the copy do not reach this series.
    ''' </summary>
    Public Overrides Function ArrClose() As Single()
        Const sPROC As String = "ArrClose"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                If mafClose Is Nothing Then
                    ArrClose = Nothing
                Else
                    ArrClose = CType(mafClose.Clone, Single())
                End If
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    ''' <summary>
    ''' Same copy rule as ArrClose: the length is the array capacity, not NumRec.
    ''' </summary>
    Public Overrides Function ArrDate() As Date()
        Const sPROC As String = "ArrDate"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                If madDate Is Nothing Then
                    ArrDate = Nothing
                Else
                    ArrDate = CType(madDate.Clone, Date())
                End If
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    Public Overrides Function ArrHigh() As Single()
        Const sPROC As String = "ArrHigh"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                If mafHigh Is Nothing Then
                    ArrHigh = Nothing
                Else
                    ArrHigh = CType(mafHigh.Clone, Single())
                End If
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    Public Overrides Function ArrLow() As Single()
        Const sPROC As String = "ArrLow"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                If mafLow Is Nothing Then
                    ArrLow = Nothing
                Else
                    ArrLow = CType(mafLow.Clone, Single())
                End If
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    Public Overrides Function ArrOpen() As Single()
        Const sPROC As String = "ArrOpen"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                If mafOpen Is Nothing Then
                    ArrOpen = Nothing
                Else
                    ArrOpen = CType(mafOpen.Clone, Single())
                End If
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    Public Overrides ReadOnly Property ArrOpenInt() As Single()
        Get
            Const sPROC As String = "ArrOpenInt"

            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    If mafOpenInt Is Nothing Then
                        ArrOpenInt = Nothing
                    Else
                        ArrOpenInt = CType(mafOpenInt.Clone, Single())
                    End If
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Nothing right after SetPriceArr, even when prices are present, until a TBO array is set
    ''' again.
    ''' </summary>
    Public Overrides ReadOnly Property ArrTBO() As Integer()
        Get
            Const sPROC As String = "ArrTBO"

            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    If malTBO Is Nothing Then
                        ArrTBO = Nothing
                    Else
                        ArrTBO = CType(malTBO.Clone, Integer())
                    End If
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides Function ArrVolume() As Single()
        Const sPROC As String = "ArrVolume"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                If mafVolume Is Nothing Then
                    ArrVolume = Nothing
                Else
                    ArrVolume = CType(mafVolume.Clone, Single())
                End If
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function

    ''' <summary>
    ''' Asks GetDPCalculation for an Indi_ATR calculation with long term and the single parameter
    ''' 14, and returns row 0 of it at record nRec.
    ''' </summary>
    Public Overrides ReadOnly Property ATR(ByVal nRec As Integer) As Single
        Get
            Const sPROC As String = "ATR+"
            Dim sTrace As String = String.Empty
            Dim oCalc As CCalculationsBase

            Try

                oCalc = Me.GetDPCalculation(enuDPCalculationType.Indi_ATR, enuTerm.Long, New Single() {14})

                Return oCalc.SingleData(0, nRec)

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Same lookup as ATR with the caller's period count, converted to Single for the parameter
    ''' array.
    ''' </summary>
    Public Overrides ReadOnly Property ATREx(ByVal nRec As Integer, ByVal lPeriods As Integer) As Single
        Get
            Const sPROC As String = "ATR"
            Dim sTrace As String = String.Empty
            Dim oCalc As CCalculationsBase

            Try
                oCalc = Me.GetDPCalculation(enuDPCalculationType.Indi_ATR, enuTerm.Long, New Single() {lPeriods})

                Return oCalc.SingleData(0, nRec)

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Looks up the calculation cache by the UniqueID text only.
    ''' </summary>
    Public Overrides Function CalculationExist(ByVal sIdentifier As String) As Boolean
        Const sPROC As String = "CalculationExist"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                CalculationExist = mcolCalculations.ContainsKey(sIdentifier)
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    Public Overrides ReadOnly Property Compression() As Short
        Get
            'Suggested implementation Get Compression

            Const sPROC As String = "Get Compression"
            Dim sTrace As String = String.Empty
            Try

                Return mnCompression

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Custom, Spread and Complex symbols use the tick size given to Initialize, which
    ''' CreateSpreadDP and CreateCCDP pass as 0; other symbol types defer to the trade period.
    ''' </summary>
    Public Overrides ReadOnly Property TickSize() As Double
        Get
            Const sPROC As String = "TickSize"

            Dim sTrace As String = String.Empty
            Try

                If mnSymbolType = enuSymbolType.Custom OrElse _
                mnSymbolType = enuSymbolType.Spread OrElse _
                mnSymbolType = enuSymbolType.Complex _
                Then
                    TickSize = mdTickSize
                Else
                    Return moTradePeriodPC.TickSize
                End If

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Read only when AddBar receives the first bar, so changing it later does not resize existing
    ''' arrays; Copy carries it to the new series.
    ''' </summary>
    Public Overrides Property InitialSize() As Integer
        Get
            Const sPROC As String = "Get InitialSize"
            Dim sTrace As String = String.Empty
            Try

                Return mnInitialSize

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
        Set(ByVal Value As Integer)
            mnInitialSize = Value
        End Set
    End Property


    ''' <summary>
    ''' Converts a date to a TBO for any periodicity and compression of this symbol. A periodicity
    ''' of -1 or 255 is replaced by this series' own. When periodicity and compression equal the
    ''' stored trade period's, that one is used; otherwise the manager supplies one for the same
    ''' symbol, country and exchange. Example: with a stored daily trade period of compression 1,
    ''' passing -1 and 1 uses it directly, while -1 and 5 asks the manager.
    ''' </summary>
    Public Overrides Function ConvertDateToTBO(ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
        Const sPROC As String = "ConvertDateToTBO"
        Dim sTrace As String = String.Empty
        Dim oTradePeriod As INSTradePeriodPC

        Try

            If nPeriodicity = CType(-1, enuPeriodicity) _
                Or nPeriodicity = CType(255, enuPeriodicity) _
                Then
                nPeriodicity = mnPeriodicity
            End If

            With moTradePeriodPC
                If .Periodicity = nPeriodicity And .Compression = nCompression Then
                    oTradePeriod = moTradePeriodPC
                Else
                    oTradePeriod = moDPMgr.GetTradePeriod(.Symbol, .Country, .Exchange, nPeriodicity, nCompression)
                End If
            End With

            Return oTradePeriod.ConvertDateToTBO(dDate)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Mirror of ConvertDateToTBO: the same replacement of -1 and 255 and the same choice of trade
    ''' period, then TBO to date.
    ''' </summary>
    Public Overrides Function ConvertTBOToDate(ByVal lTBO As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date
        Const sPROC As String = "ConvertTBOToDate"
        Dim sTrace As String = String.Empty
        Dim oTradePeriod As INSTradePeriodPC

        Try

            If nPeriodicity = CType(-1, enuPeriodicity) _
                Or nPeriodicity = CType(255, enuPeriodicity) _
                Then
                nPeriodicity = mnPeriodicity
            End If

            With moTradePeriodPC
                If .Periodicity = nPeriodicity And .Compression = nCompression Then
                    oTradePeriod = moTradePeriodPC
                Else
                    oTradePeriod = moDPMgr.GetTradePeriod(.Symbol, .Country, .Exchange, nPeriodicity, nCompression)
                End If
            End With

            Return oTradePeriod.ConvertTBOToDate(lTBO)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Chooses the trade period as ConvertDateToTBO does but without replacing -1 or 255, so those
    ''' values are compared as they are and, when they differ, passed to the manager unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property TradePeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC
        Get
            Const sPROC As String = "Get TradePeriod"

            Dim sTrace As String = String.Empty
            Try

                With moTradePeriodPC
                    If .Periodicity = nPeriodicity And .Compression = nCompression Then
                        TradePeriod = moTradePeriodPC
                    Else
                        TradePeriod = moDPMgr.GetTradePeriod(.Symbol, .Country, .Exchange, nPeriodicity, nCompression)
                    End If
                End With

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property


    Public Overrides ReadOnly Property Country() As String
        Get
            'Suggested implementation Get Country

            Const sPROC As String = "Get Country"
            Dim sTrace As String = String.Empty
            Try

                Return msCountry

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Set True by ProcessDP, ProcessTick, SetArrTBO, SetDate, SetPrice, SetPriceArr and the TBO
    ''' setter; no member of this class sets it back to False.
    ''' </summary>
    Public Overrides ReadOnly Property Dirty() As Boolean
        Get
            Const sPROC As String = "Dirty"

            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mbDirty
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Computed on the first read only; afterwards only ProcessDP with bCalcTBO computes it again,
    ''' so bars changed through other members leave the earlier answer in place. This getter takes
    ''' no lock itself; CalculateOHLC takes the writer lock.
    ''' </summary>
    Public Overrides ReadOnly Property OHLC() As Boolean
        Get
            Const sPROC As String = "OHLC"

            Dim sTrace As String = String.Empty
            Try

                If mbOHLCCalculated = False Then Me.CalculateOHLC()

                Return mbOHLC

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    Public Overrides ReadOnly Property Exchange() As String
        Get
            'Suggested implementation Get Exchange

            Const sPROC As String = "Get Exchange"
            Dim sTrace As String = String.Empty
            Try

                Return msExchange

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Returns the index of the record whose date matches within half a second or, if none does, of
    ''' the last record before dDate; dates after the last record give the last index. Returns -1
    ''' when dDate precedes the first record, when the series is empty, or when the catch runs.
    ''' Example: dates Jan 1, Jan 2 and Jan 5 searched for Jan 3 give 1.
    ''' </summary>
    Public Overrides Function FindRecordByDate(ByVal dDate As Date) As Integer
        Const sPROC As String = "FindRecordByDate"
        Dim sTrace As String = String.Empty
        Try

            Return FindDate(dDate, False)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' Same rule by TBO: the exact match, else the last record with a smaller TBO, and -1 when lTBO
    ''' is below the first record's or the catch runs.
    ''' </summary>
    Public Overrides Function FindRecordByTBO(ByVal lTBO As Integer) As Integer
        Const sPROC As String = "FindRecordByTBO"
        Dim sTrace As String = String.Empty
        Try

            Return FindTBO(lTBO, False)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            Return -1
        End Try

    End Function


    ''' <summary>
    ''' The non-generic SortedList indexer yields Nothing for an absent key, so an unknown
    ''' identifier returns Nothing rather than throwing.
    ''' </summary>
    Public Overrides Function GetCalculation(ByVal sIdentifier As String) As CCalculationsBase
        Const sPROC As String = "GetCalculation"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                GetCalculation = CType(mcolCalculations(sIdentifier), CCalculationsBase)
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function

    ''' <summary>
    ''' The manager maps nType to a confirming symbol for this series; an empty or missing symbol
    ''' (Len of Nothing is 0) gives Nothing, otherwise that series is fetched through GetDPEx at the
    ''' requested periodicity and compression.
    ''' </summary>
    Public Overrides Function GetDP(ByVal nType As enuDPConfirmation, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        'Suggested implementation Get GetDP

        Const sPROC As String = "Get GetDP"
        Dim sTrace As String = String.Empty

        Dim sSymbol As String
        Dim sCountry As String
        Dim sExchange As String
        Dim nSymbolType As enuSymbolType

        Try

            Me.GetConfirmingSymbolOT(nType, sSymbol, sCountry, sExchange, nSymbolType)

            If Len(sSymbol) > 0 Then
                Return Me.GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression)
            Else
                Return Nothing
            End If

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Returns the cached calculation of the given type, term and parameters, creating and
    ''' calculating it when absent. A fresh object is configured first because its UniqueID is the
    ''' cache key; if that key is already cached and no COT update is pending, the cached object is
    ''' returned and the fresh one dropped. Types the Select Case does not list are logged and give
    ''' Nothing.
    ''' </summary>
    Public Overrides Function GetDPCalculation(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, ByRef afParam() As Single) As CCalculationsBase
        Const sPROC As String = "GetDPCalculation"

        Dim sTrace As String = String.Empty
        Try


            ' One writer lock covers lookup and insertion, so two threads asking for the same
            ' calculation cannot both add it; AddCalculation takes the same lock again on this
            ' thread.
            moDataLock.AcquireWriterLock(TIMEOUT)


            Try

                Dim oCalc As CCalculationsBase
                Dim lPar As Integer
                Dim sCalcID As String

                Select Case nType

                    Case enuDPCalculationType.Indi_Volatility
                        oCalc = New CCalc_DPVolatility
                    Case enuDPCalculationType.Indi_TrendLines
                        oCalc = New CCalc_DPTrendLines
                    Case enuDPCalculationType.Indi_ZigZags
                        oCalc = New CCalc_DPZigZags
                    Case enuDPCalculationType.Indi_ADX
                        oCalc = New CCalc_SimpleMovAvg
                    Case enuDPCalculationType.Indi_Median
                        oCalc = New CCalc_DPMedian
                    Case enuDPCalculationType.Indi_COT
                        oCalc = New CCalc_DPCOTData
                    Case enuDPCalculationType.Indi_PointAndFigure
                        oCalc = New CCalc_PointAndFigure
                    Case enuDPCalculationType.Indi_SwingLevels
                        oCalc = New CCalc_DPSWLevels
                    Case enuDPCalculationType.Indi_EquityCurve
                        oCalc = New CCalc_EquityCurve
                    ' Returning from inside the Try still runs the Finally, so the writer lock is
                    ' released.
                    Case Else
                        modOTError.Log("GetDPCalculation: Unknown calculation type: " & CType(nType, Integer))
                        Return Nothing
                End Select


                oCalc.Term = nTerm

                ' Parameter i goes into ParameterValue(i), starting at index 0; GetValue throws
                ' IndexOutOfRangeException when afParam holds fewer than NumParameters values, and
                ' values past NumParameters are ignored.
                For lPar = 0 To oCalc.NumParameters - 1
                    oCalc.ParameterValue(lPar) = CType(afParam.GetValue(lPar), Single)
                Next

                sCalcID = oCalc.UniqueID


                If mcolCalculations.ContainsKey(sCalcID) = True AndAlso mbCOTUpdate = False Then
                    GetDPCalculation = CType(mcolCalculations(sCalcID), CCalculationsBase)

                Else

                    ' With a COT update pending the old entry is removed first, so AddCalculation
                    ' can insert the new object under the same key without a duplicate-key error.
                    If mbCOTUpdate = True AndAlso mcolCalculations.ContainsKey(sCalcID) = True Then
                        mcolCalculations.Remove(sCalcID)
                    End If

                    Call Me.AddCalculation(oCalc)

                    GetDPCalculation = oCalc

                End If
                ' Lowered on both paths, so a pending COT update rebuilds only the first
                ' calculation requested after it.
                mbCOTUpdate = False

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Asks the manager whether the given symbol is in its list named VTFocusList.
    ''' </summary>
    Public Function IsSymbolInVTFocusList(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
        'Suggested implementation IsSymbolInVTFocusList

        Const sPROC As String = "IsSymbolInVTFocusList"
        Dim sTrace As String = String.Empty
        Try

            Return moDPMgr.InList("VTFocusList", sSymbol, sCountry, sExchange, nSymbolType)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function

    ''' <summary>
    ''' Fetches another series through the manager. bConfirming is True when the request names this
    ''' series itself (strings compared without case, symbol types equal), and this series' identity
    ''' goes along as the confirming symbol in every case.
    ''' </summary>
    Public Overrides Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
        'Suggested implementation Get GetDPEx

        Const sPROC As String = "Get GetDPEx"
        Dim sTrace As String = String.Empty
        Dim bConfirming As Boolean

        Try

            bConfirming = (StrComp(sSymbol, msSymbol, CompareMethod.Text) = 0 And _
                StrComp(sCountry, msCountry, CompareMethod.Text) = 0 And _
                StrComp(sExchange, msExchange, CompareMethod.Text) = 0 And _
                nSymbolType = mnSymbolType)

            Dim oConfirmingSymbol As New tSymbol
            oConfirmingSymbol.sSymbol = msSymbol
            oConfirmingSymbol.sCountry = msCountry
            oConfirmingSymbol.sExchange = msExchange
            oConfirmingSymbol.nSymbolType = mnSymbolType

            Return moDPMgr.GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, oConfirmingSymbol, nPeriodicity, nCompression, bConfirming)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Stores identity, trade period and data sources without touching the arrays, so it can run
    ''' before any bars exist; Copy, CreateSpreadDP and CreateCCDP call it first on their new
    ''' instances.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, _
                                    ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                    ByVal dTickSize As Double, _
                                    ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, _
                                    ByVal oTradePeriod As INSTradePeriodPC, _
                                    ByVal oDPMgr As IOTDPMgr, _
                                    ByVal oCOTCmdtyData As CCOTCommodityDataBase, _
                                    ByVal oSeasonalityData As CSeasonalityBase)
        'Suggested implementation Initialize


        Const sPROC As String = "Initialize"
        Dim sTrace As String = String.Empty

        Try

            msSymbol = sSymbol
            msCountry = sCountry
            msExchange = sExchange
            mnSymbolType = nSymbolType
            mdTickSize = dTickSize
            mnPeriodicity = nPeriodicity
            mnCompression = nCompression
            moTradePeriodPC = oTradePeriod

            ' Only daily series register themselves with the trade period through SetDP.
            If nPeriodicity = enuPeriodicity.Daily Then
                moTradePeriodPC.SetDP(Me)
            End If

            moDPMgr = oDPMgr

            moCOTCmdtyData = oCOTCmdtyData
            moSeasonalityData = oSeasonalityData


        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Sub


    Public Overrides ReadOnly Property NumRec() As Integer
        Get
            'Suggested implementation Get NumRec

            Const sPROC As String = "Get NumRec"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mlNumRec
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reads one slot with only the array's own bounds check: an index at or above NumRec but below
    ''' capacity returns whatever that spare slot holds, and one beyond capacity raises
    ''' IndexOutOfRangeException into the catch filter.
    ''' </summary>
    Public Overrides ReadOnly Property Open(ByVal nRec As Integer) As Single
        Get
            'Suggested implementation Get Open
            Const sPROC As String = "Get Open"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mafOpen(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property High(ByVal nRec As Integer) As Single
        Get
            'Suggested implementation Get High
            Const sPROC As String = "Get High"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mafHigh(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Low(ByVal nRec As Integer) As Single
        Get
            'Suggested implementation Get Low
            Const sPROC As String = "Get Low"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mafLow(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Close(ByVal nRec As Integer) As Single
        Get
            'Suggested implementation Get Close
            Const sPROC As String = "Get Close"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mafClose(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Volume(ByVal nRec As Integer) As Single
        Get
            'Suggested implementation Get Volume
            Const sPROC As String = "Get Volume"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mafVolume(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property OpenInt(ByVal nRec As Integer) As Single
        Get
            'Suggested implementation Get OpenInt

            Const sPROC As String = "Get OpenInt"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return mafOpenInt(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Holds the raw dates given to AddBar, SetDate or SetPriceArr until ProcessDP with bCalcTBO
    ''' replaces them with the trade period's normalized dates.
    ''' </summary>
    Public Overrides ReadOnly Property [Date](ByVal nRec As Integer) As Date
        Get
            Const sPROC As String = "Get Date"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return madDate(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    Public Overrides Property ProfitData() As IProfitData
        Get
            'Suggested implementation Get ProfitData
            Const sPROC As String = "Get ProfitData"
            Dim sTrace As String = String.Empty
            Try

                Return moProfitData

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
        Set(ByVal oProfitData As IProfitData)
            moProfitData = oProfitData
        End Set
    End Property


    Public Overrides ReadOnly Property Periodicity() As enuPeriodicity
        Get
            'Suggested implementation Get Periodicity

            Const sPROC As String = "Get Periodicity"
            Dim sTrace As String = String.Empty
            Try

                Return mnPeriodicity

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Normalizes records from lStartRec onward and then reruns every cached calculation from that
    ''' record. With bCalcTBO each date is validated by the trade period, replaced by its normalized
    ''' form and given its TBO, and CalculateOHLC runs again. With bValidate, records with an
    ''' invalid date at the start and records not strictly later than their predecessor are removed,
    ''' FilterData clips spikes, and the arrays are trimmed to the count.
    ''' </summary>
    Public Overrides Sub ProcessDP(ByVal bCalcTBO As Boolean, ByVal bValidate As Boolean, ByVal lStartRec As Integer, ByVal bTraceData As Boolean)
        Const sPROC As String = "ProcessDP"
        Dim dDateTemp As Date
        Dim lTBOTemp As Integer

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)

            Try

                mbDirty = True

                ' A negative start, such as mlNumRec - 2 from ProcessTick on a one-record series,
                ' becomes 0.
                If lStartRec < 0 Then
                    lStartRec = 0
                End If

                ' As in AddBar, a missing TBO array is rebuilt zero-filled so the loop below can
                ' write into it.
                If malTBO Is Nothing Then ReDim malTBO(mlNumRec - 1)

                Dim l As Integer, m As Integer

                If bCalcTBO = True Then

                    For m = lStartRec To mlNumRec - 1
                        If moTradePeriodPC.ValidateDate(madDate(m), dDateTemp, lTBOTemp) = False Then
                            ' date is invalid so flag dp to be validated
                            If bTraceData Then _
                            modOTError.Log("ProcessDP: " & msSymbol & Format$(mnPeriodicity) & "/" & Format$(mnCompression) & ", Received out of session/invalid date (" & Format$(madDate(m)) & ")")
                            ' Forcing validation makes sure the record marked below is removed
                            ' even when the caller passed bValidate False.
                            bValidate = True
                            ' Date.MinValue sorts before every real date, so a marked record that
                            ' is not removed as a leading record is caught by the sequence check
                            ' below as not later than its predecessor.
                            madDate(m) = Date.MinValue
                        Else
                            madDate(m) = dDateTemp
                            malTBO(m) = lTBOTemp
                        End If
                    Next

                    ' Recomputes the flag over every record, not only those from lStartRec.
                    CalculateOHLC()
                End If

                If bValidate = True Then

                    ' make sure there are no records with invalid date on the end
                    Do While mlNumRec > lStartRec
                        ' The test reads record 0 while the shift starts at lStartRec, so with
                        ' lStartRec 0 each pass deletes one leading invalid record: dates Min,
                        ' Min, Jan 3 become just Jan 3 after two passes.
                        If madDate(0) <> Date.MinValue Then Exit Do     ' hit valid record so exit loop

                        ' shift ohlcv etc. data for records after bad record back one to remove bad record
                        For l = lStartRec To mlNumRec - 2
                            madDate(l) = madDate(l + 1)
                            mafOpen(l) = mafOpen(l + 1)
                            mafHigh(l) = mafHigh(l + 1)
                            mafLow(l) = mafLow(l + 1)
                            mafClose(l) = mafClose(l + 1)
                            mafVolume(l) = mafVolume(l + 1)
                            malTBO(l) = malTBO(l + 1)
                            mafOpenInt(l) = mafOpenInt(l + 1)
                        Next
                        mlNumRec = mlNumRec - 1
                    Loop

                    ' now make sure dates are in sequence and get rid of any that aren't not
                    m = IIf(lStartRec > 0, lStartRec, 1)
                    ' Checking starts at index 1 at least so that m - 1 is a valid index; IIf
                    ' returns Object, which Option Strict Off converts to Integer.
                    Do While m < mlNumRec
                        ' Equal dates count as out of sequence, so of several records with one
                        ' date only the first stays.
                        If madDate(m) <= madDate(m - 1) Then
                            ' date is not in sequence, so remove it
                            For l = m To mlNumRec - 2
                                madDate(l) = madDate(l + 1)
                                mafOpen(l) = mafOpen(l + 1)
                                mafHigh(l) = mafHigh(l + 1)
                                mafLow(l) = mafLow(l + 1)
                                mafClose(l) = mafClose(l + 1)
                                mafVolume(l) = mafVolume(l + 1)
                                malTBO(l) = malTBO(l + 1)
                                mafOpenInt(l) = mafOpenInt(l + 1)
                            Next
                            mlNumRec = mlNumRec - 1
                            ' Stepping back makes the next pass recheck the same index, which now
                            ' holds the shifted-in record: dates 1, 2, 2, 3 drop the second 2,
                            ' then compare 3 with 2 and keep it.
                            m = m - 1
                        End If
                        m = m + 1
                    Loop

                    ' Spike clipping runs after the removals so it compares the compacted
                    ' neighbours.
                    Call FilterData(lStartRec)

                    ' Trims capacity to the count; with no records left ResizeArrays takes its
                    ' non-preserving branch and leaves empty arrays.
                    Call ResizeArrays(True, mlNumRec)

                End If

                ' Runs whether or not validation happened, so every call reruns the cached
                ' calculations from lStartRec.
                UpdateCalculations(lStartRec)

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Counts records whose open equals high, low and close; mbOHLC becomes False once those reach
    ''' 95 percent of all records. Example: 100 records with 96 flat give 0.96 and False, with 10
    ''' flat 0.1 and True. The / operator on Integers yields Double, so an empty series gives 0 / 0
    ''' = NaN, the comparison fails and mbOHLC becomes False.
    ''' </summary>
    Private Sub CalculateOHLC()
        Const sPROC As String = "CalculateOHLC"
        Dim lOHLC As Integer
        Dim lRec As Integer

        moDataLock.AcquireWriterLock(TIMEOUT)
        Try

            'Record must be included if any price is different to others
            For lRec = 0 To mlNumRec - 1
                If mafOpen(lRec) = mafHigh(lRec) AndAlso _
                       mafOpen(lRec) = mafLow(lRec) AndAlso _
                       mafOpen(lRec) = mafClose(lRec) _
                       Then
                    lOHLC = lOHLC + 1
                End If
            Next

            If (lOHLC / mlNumRec) < 0.95 Then
                mbOHLC = True
            Else
                mbOHLC = False
            End If

            mbOHLCCalculated = True

        Finally
            moDataLock.ReleaseWriterLock()
        End Try
    End Sub

    ''' <summary>
    ''' Holds a reader lock so the count read here matches the arrays the overload copies; the
    ''' overload takes the reader lock again on the same thread.
    ''' </summary>
    Public Overrides Function Copy() As IOTDP
        Const sPROC As String = "Copy"
        Dim sTrace As String = String.Empty

        Try

            moDataLock.AcquireReaderLock(TIMEOUT)
            Try
                Copy = Copy(mlNumRec)
            Finally
                moDataLock.ReleaseReaderLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    ''' <summary>
    ''' Builds a new series with the same identity and the same trade period, manager, COT,
    ''' seasonality and profit data objects, shared rather than duplicated, plus copies of the first
    ''' nNumRec records; nNumRec above the count is lowered to it. Cached calculations are not
    ''' carried over, so the new series starts with an empty cache.
    ''' </summary>
    Public Overrides Function Copy(ByVal nNumRec As Integer) As IOTDP
        Const sPROC As String = "Copy"
        Dim sTrace As String = String.Empty

        Try

            Dim oNewDP As New CDP
            Dim adNewDate() As Date
            Dim alNewTBO() As Integer
            Dim afNewClose() As Single
            Dim afNewOpen() As Single
            Dim afNewHigh() As Single
            Dim afNewLow() As Single
            Dim afNewVolume() As Single
            Dim afNewOpenInt() As Single


            moDataLock.AcquireReaderLock(TIMEOUT)

            Try

                oNewDP.Initialize(msSymbol, msCountry, msExchange, mnSymbolType, mdTickSize, mnPeriodicity, mnCompression, moTradePeriodPC, moDPMgr, moCOTCmdtyData, moSeasonalityData)

                oNewDP.InitialSize = mnInitialSize
                oNewDP.ProfitData = moProfitData

                If nNumRec > mlNumRec Then
                    nNumRec = mlNumRec
                End If

                ReDim adNewDate(nNumRec - 1)
                ReDim alNewTBO(nNumRec - 1)
                ReDim afNewOpen(nNumRec - 1)
                ReDim afNewHigh(nNumRec - 1)
                ReDim afNewLow(nNumRec - 1)
                ReDim afNewClose(nNumRec - 1)
                ReDim afNewVolume(nNumRec - 1)
                ReDim afNewOpenInt(nNumRec - 1)

                ' If any source array is missing, the new arrays stay zero-filled at the requested
                ' size.
                If Not madDate Is Nothing AndAlso _
                        Not malTBO Is Nothing AndAlso _
                        Not mafOpen Is Nothing AndAlso _
                        Not mafHigh Is Nothing AndAlso _
                        Not mafLow Is Nothing AndAlso _
                        Not mafClose Is Nothing AndAlso _
                        Not mafVolume Is Nothing AndAlso _
                        Not mafOpenInt Is Nothing _
                        Then
                    Array.Copy(madDate, adNewDate, nNumRec)
                    Array.Copy(malTBO, alNewTBO, nNumRec)
                    Array.Copy(mafOpen, afNewOpen, nNumRec)
                    Array.Copy(mafHigh, afNewHigh, nNumRec)
                    Array.Copy(mafLow, afNewLow, nNumRec)
                    Array.Copy(mafClose, afNewClose, nNumRec)
                    Array.Copy(mafVolume, afNewVolume, nNumRec)
                    Array.Copy(mafOpenInt, afNewOpenInt, nNumRec)
                End If

            Finally
                ' The lock is released before the new series is filled, since those calls take the
                ' new object's own lock.
                moDataLock.ReleaseReaderLock()
            End Try

            ' SetPriceArr sets the TBO array to Nothing, so SetArrTBO has to follow it.
            Call oNewDP.SetPriceArr(nNumRec, afNewOpen, afNewHigh, afNewLow, afNewClose, afNewVolume, adNewDate, afNewOpenInt)

            Call oNewDP.SetArrTBO(alNewTBO)
            ' The new object has no calculations yet, so this runs none; the setters above have
            ' left it marked dirty.
            Call oNewDP.UpdateCalculations(0)

            Copy = oNewDP

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    Public Overrides Function COTCmdtyData() As CCOTCommodityDataBase
        'Suggested implementation Get COTCmdtyData

        Const sPROC As String = "Get COTCmdtyData"
        Dim sTrace As String = String.Empty
        Try

            Return moCOTCmdtyData

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try


    End Function


    ''' <summary>
    ''' Unlike UpdateCOTData it leaves mbCOTUpdate alone, so GetDPCalculation keeps returning cached
    ''' calculations as they are.
    ''' </summary>
    Public Sub SetCOTCmdtyData(ByVal oData As CCOTCommodityDataBase)
        'Suggested implementation Set COTCmdtyData

        Const sPROC As String = "Set COTCmdtyData"
        Dim sTrace As String = String.Empty
        Try

            moCOTCmdtyData = oData

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Removes by UniqueID without disposing the object; SortedList.Remove ignores a key that is
    ''' absent.
    ''' </summary>
    Public Overrides Sub RemoveCalculation(ByVal oCalculation As CCalculationsBase)
        Const sPROC As String = "RemoveCalculation"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                mcolCalculations.Remove(oCalculation.UniqueID)

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    Public Overrides Function SeasonalityData() As CSeasonalityBase
        'Suggested implementation Get SeasonalityData

        Const sPROC As String = "Get SeasonalityData"
        Dim sTrace As String = String.Empty
        Try

            Return moSeasonalityData

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try


    End Function


    ''' <summary>
    ''' The CType cast throws InvalidCastException when the object is not a CSeasonalityBase.
    ''' </summary>
    Public Sub SetSeasonalityData(ByVal oData As IOTSeasonalityData)
        'Suggested implementation Set SeasonalityData

        Const sPROC As String = "Set SeasonalityData"
        Dim sTrace As String = String.Empty
        Try

            moSeasonalityData = CType(oData, CSeasonalityBase)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the caller's array itself rather than a copy, so later changes by the caller show up
    ''' here; its length is not checked against the count.
    ''' </summary>
    Public Overrides Sub SetArrTBO(ByRef alTBO() As Integer)
        'Suggested implementation SetArrTBO

        Const sPROC As String = "SetArrTBO"
        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                malTBO = alTBO
                mbDirty = True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Changes only the date; the record's TBO stays as it was until ProcessDP with bCalcTBO
    ''' recomputes it.
    ''' </summary>
    Public Overrides Sub SetDate(ByVal nRec As Integer, ByRef dDate As Date)
        Const sPROC As String = "SetDate"
        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                madDate(nRec) = dDate
                mbDirty = True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the count and resizes all arrays to exactly that size, keeping existing values; added
    ''' records are zeros with the default date. CreateSpreadDP and CreateCCDP use it to allocate
    ''' room before filling records through SetDate and SetPrice.
    ''' </summary>
    Public Overrides Sub SetNumRec(ByVal lNumRec As Integer)
        Const sPROC As String = "SetNumRec"
        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                If lNumRec < mlNumRec Then
                    mlNumRec = lNumRec
                End If

                Call ResizeArrays(True, lNumRec)

                mlNumRec = lNumRec

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Writes one record's six values with no check against the count and no recalculation.
    ''' </summary>
    Public Overrides Sub SetPrice(ByVal nRec As Integer, ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, ByVal fClose As Single, ByVal fVolume As Single, ByVal fOpenInt As Single)
        Const sPROC As String = "SetPrice"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                mafOpenInt(nRec) = fOpenInt
                mafHigh(nRec) = fHigh
                mafOpen(nRec) = fOpen
                mafLow(nRec) = fLow
                mafClose(nRec) = fClose
                mafVolume(nRec) = fVolume

                mbDirty = True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Adopts the caller's arrays by reference and makes lNumRec the count; their lengths are not
    ''' checked against it. The TBO array becomes Nothing, so TBO lookups need ProcessDP with
    ''' bCalcTBO or SetArrTBO before they give useful values.
    ''' </summary>
    Public Overrides Sub SetPriceArr(ByVal lNumRec As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef adDate() As Date, ByRef afOpenInt() As Single)
        Const sPROC As String = "SetPriceArr"
        Dim sTrace As String = String.Empty
        Try

            ' Missing arrays are allowed only with a count of zero or less; otherwise the
            ' ArgumentException reaches the catch filter before any state changes.
            If lNumRec > 0 Then
                If afOpen Is Nothing _
                    Or afHigh Is Nothing _
                    Or afLow Is Nothing _
                    Or afClose Is Nothing _
                    Or afVolume Is Nothing _
                    Or adDate Is Nothing _
                    Or afOpenInt Is Nothing _
                    Then
                    Throw New System.ArgumentException("SetPriceArr: arrays cannot be Nothing!")
                End If
            End If

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                If lNumRec < mlNumRec Then
                    mlNumRec = lNumRec
                End If

                mafClose = afClose
                mafOpen = afOpen
                mafHigh = afHigh
                mafLow = afLow
                mafVolume = afVolume
                madDate = adDate
                mafOpenInt = afOpenInt
                malTBO = Nothing
                mlNumRec = lNumRec

                mbDirty = True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    Public Overrides ReadOnly Property Symbol() As String
        Get
            'Suggested implementation Get Symbol

            Const sPROC As String = "Get Symbol"
            Dim sTrace As String = String.Empty
            Try

                Return msSymbol

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
    End Property

    Public Overrides ReadOnly Property SymbolType() As enuSymbolType
        Get
            'Suggested implementation Get SymbolType

            Const sPROC As String = "Get SymbolType"
            Dim sTrace As String = String.Empty
            Try

                Return mnSymbolType

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the stored TBO and the setter replaces one and marks the series dirty;
    ''' the index is checked only against the array bounds.
    ''' </summary>
    Public Overrides Property TBO(ByVal nRec As Integer) As Integer
        Get
            'Suggested implementation Get TBO

            Const sPROC As String = "Get TBO"
            Dim sTrace As String = String.Empty
            Try

                moDataLock.AcquireReaderLock(TIMEOUT)
                Try
                    Return malTBO(nRec)
                Finally
                    moDataLock.ReleaseReaderLock()
                End Try

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
        Set(ByVal Value As Integer)
            'Suggested implementation Set TBO

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                malTBO(nRec) = Value
                mbDirty = True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try
        End Set
    End Property

    Public Overrides ReadOnly Property TradePeriodPC() As INSTradePeriodPC
        Get
            'Suggested implementation Get TradePeriodPC

            Const sPROC As String = "Get TradePeriodPC"
            Dim sTrace As String = String.Empty
            Try

                Return moTradePeriodPC

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reruns every cached calculation from lStartRec. A temporary list keyed by UpdateOrder, an
    ''' underscore and the UniqueID sets the order, and those keys sort as text, so an UpdateOrder
    ''' of 10 runs before one of 2 because "10_" sorts first. Keys stay unique because the UniqueIDs
    ''' are.
    ''' </summary>
    Public Overrides Sub UpdateCalculations(ByVal lStartRec As Integer)
        Const sPROC As String = "UpdateCalculations"

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                Dim oCalc As CCalculationsBase
                Dim olcalc As New SortedList
                Dim lIndex As Integer

                For lIndex = 0 To mcolCalculations.Count - 1
                    oCalc = CType(mcolCalculations.GetByIndex(lIndex), CCalculationsBase)
                    olcalc.Add(oCalc.UpdateOrder & "_" & oCalc.UniqueID, oCalc)
                Next

                For Each oCalc In olcalc.Values
                    ' Calculations run under the writer lock, so they can read this series back
                    ' through its locked members while other threads wait until all have finished.
                    oCalc.Calculate(Me, lStartRec)
                Next


            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    Public Overrides Function GetSymbolObject() As INSSymbol
        Const sPROC As String = "GetSymbolObject"
        Dim sTrace As String = String.Empty
        Try

            Return moDPMgr.GetSymbolObject(Me)

        Catch ex As Exception When _
       modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try


    End Function

    ''' <summary>
    ''' Changes the symbol identity, fetching a new trade period from the manager when none is set,
    ''' when country or exchange change, or when a daily series changes symbol; a non-daily series
    ''' changing only its symbol keeps its trade period. The test runs before the fields are
    ''' overwritten because it compares with the old values. Arrays and calculations are untouched.
    ''' </summary>
    Public Overrides Sub SetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Const sPROC As String = "SetSymbol"
        Dim sTrace As String = String.Empty
        Try

            If moTradePeriodPC Is Nothing OrElse String.Compare(sCountry, msCountry, True) <> 0 OrElse String.Compare(sExchange, msExchange, True) <> 0 OrElse (mnPeriodicity = enuPeriodicity.Daily AndAlso String.Compare(sSymbol, msSymbol, True) <> 0) Then
                moTradePeriodPC = moDPMgr.GetTradePeriod(sSymbol, sCountry, sExchange, mnPeriodicity, mnCompression)
            End If

            msSymbol = sSymbol
            msCountry = sCountry
            msExchange = sExchange
            mnSymbolType = nSymbolType

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    Public Overrides Function GetDPMgr() As IOTDPMgr
        Const sPROC As String = "GetDPMgr"
        Dim sTrace As String = String.Empty
        Try

            Return moDPMgr

        Catch ex As Exception When _
       modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function

    ''' <summary>
    ''' Returns a pivot value from a ZigZags calculation at the record for dMarketDate: row 0 for
    ''' previous pivot high, row 1 for previous pivot low, otherwise the larger of both. The date
    ''' matches the last record directly or goes through FindRecordByDate, which falls back to the
    ''' last earlier record; -1 when the series is empty or the date precedes every record.
    ''' </summary>
    Public Overrides Function GetPivotPointForDate(ByVal dMarketDate As Date, ByVal nPivotPointType As enuPivotPointType) As Integer
        Const sPROC As String = "GetPivotPointForDate"
        Dim sTrace As String = String.Empty
        Try

            Dim lRec As Integer
            Dim lPivot As Integer
            Dim lOldNumRec As Integer

            Dim oLongTermZzRsa As CCalculationsBase
            Dim afParams() As Single = {0}


            ' A writer lock is needed because the earlier-record path briefly changes mlNumRec.
            moDataLock.AcquireWriterLock(TIMEOUT)

            Try

                If mlNumRec = 0 Then Return -1

                If madDate(mlNumRec - 1).CompareTo(dMarketDate) = 0 Then
                    lRec = mlNumRec - 1
                Else
                    lRec = FindRecordByDate(dMarketDate)
                End If

                If lRec < 0 Then Return -1

                If lRec = mlNumRec - 1 Then
                    ' At the last record the cached long-term ZigZags calculation with parameter 0
                    ' serves.
                    oLongTermZzRsa = GetDPCalculation(enuDPCalculationType.Indi_ZigZags, enuTerm.Long, afParams)
                Else
                    oLongTermZzRsa = New CCalc_DPZigZags
                    lOldNumRec = mlNumRec
                    ' Cutting the count to lRec + 1 makes the temporary calculation see only bars
                    ' up to the requested record, and the inner Finally restores it even when
                    ' Calculate throws; with 500 records and lRec 199 the calculation sees 200.
                    mlNumRec = lRec + 1
                    Try
                        oLongTermZzRsa.Calculate(Me)
                    Finally
                        mlNumRec = lOldNumRec
                    End Try

                End If

                If nPivotPointType = enuPivotPointType.PreviousPivotHigh Then
                    lPivot = oLongTermZzRsa.IntegerData(0, lRec)
                ElseIf nPivotPointType = enuPivotPointType.PreviousPivotLow Then
                    lPivot = oLongTermZzRsa.IntegerData(1, lRec)
                Else
                    ' For any other pivot type the larger of rows 0 and 1 at lRec is returned.
                    lPivot = Math.Max(oLongTermZzRsa.IntegerData(0, lRec), oLongTermZzRsa.IntegerData(1, lRec))
                End If

                Return lPivot

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As Exception When _
       modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function

    ''' <summary>
    ''' Multiplies open, high, low and close of every record by fPriceModifier; volume and open
    ''' interest stay, and neither mbDirty nor the cached calculations change. Example: a factor of
    ''' 0.01 turns a close of 1250 into 12.5.
    ''' </summary>
    Public Overrides Sub AdjustDPDataWithPriceModifier(ByVal fPriceModifier As Single)
        Const sPROC As String = "AdjustDPDataWithPriceModifier"

        Dim sTrace As String = String.Empty
        Try

            Dim lRec As Integer

            moDataLock.AcquireWriterLock(TIMEOUT)

            Try

                If mlNumRec = 0 Then Exit Sub

                For lRec = 0 To mlNumRec - 1
                    mafClose(lRec) = mafClose(lRec) * fPriceModifier
                    mafHigh(lRec) = mafHigh(lRec) * fPriceModifier
                    mafLow(lRec) = mafLow(lRec) * fPriceModifier
                    mafOpen(lRec) = mafOpen(lRec) * fPriceModifier
                Next

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Drops records after dEndDate and returns True when the series then ends at that record.
    ''' Returns False when empty, when the last record is already before dEndDate, or when dEndDate
    ''' resolves to record 0 or before it. A date between records keeps the earlier record as the
    ''' new last one: daily Jan 1 to Jan 10 cut at Jan 5 keeps five records. Calculations are not
    ''' rerun.
    ''' </summary>
    Public Overrides Function ReduceDataByEndDate(ByVal dEndDate As Date) As Boolean
        Const sPROC As String = "ReduceDataByEndDate"

        Dim sTrace As String = String.Empty
        Try

            Dim lRec As Integer

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                If mlNumRec = 0 Then Return False

                If madDate(mlNumRec - 1) < dEndDate Then Return False

                lRec = FindRecordByDate(dEndDate)

                If lRec <= 0 Then Return False

                ' Already ending at that record counts as success without resizing.
                If mlNumRec = lRec + 1 Then Return True

                mlNumRec = lRec + 1
                Call ResizeArrays(True, mlNumRec)

                Return True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As Exception When _
       modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    ''' <summary>
    ''' Drops records before dStartDate by shifting the rest to the front with ReduceData. Returns
    ''' False when empty, when the first record is after dStartDate, or when the date resolves to
    ''' record 0. With ten records and dStartDate matching record 3, seven stay and old record 3
    ''' becomes record 0; a date between records keeps the earlier record as well.
    ''' </summary>
    Public Overrides Function ReduceDataByStartDate(ByVal dStartDate As Date) As Boolean
        Const sPROC As String = "ReduceDataByStartDate"

        Dim sTrace As String = String.Empty
        Try

            Dim lRec As Integer
            Dim bReduced As Boolean

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                If mlNumRec = 0 Then Return False

                If madDate(0) > dStartDate Then Return False

                lRec = FindRecordByDate(dStartDate)

                If lRec <= 0 Then Return False

                bReduced = ReduceData(mlNumRec - lRec)

                Return bReduced

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As Exception When _
       modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    ''' <summary>
    ''' Resizes all eight arrays to nSize together. With bPreserve and a positive size, values up to
    ''' the new length are kept; otherwise each array is freshly zero-filled, and a size of 0 gives
    ''' empty arrays rather than Nothing. Callers set mlNumRec themselves.
    ''' </summary>
    Private Sub ResizeArrays(ByVal bPreserve As Boolean, ByVal nSize As Integer)

        moDataLock.AcquireWriterLock(TIMEOUT)

        Try

            If bPreserve And nSize > 0 Then
                ReDim Preserve mafOpen(nSize - 1)
                ReDim Preserve mafHigh(nSize - 1)
                ReDim Preserve mafLow(nSize - 1)
                ReDim Preserve mafClose(nSize - 1)
                ReDim Preserve mafVolume(nSize - 1)
                ReDim Preserve madDate(nSize - 1)
                ReDim Preserve malTBO(nSize - 1)
                ReDim Preserve mafOpenInt(nSize - 1)

            Else
                ReDim mafOpen(nSize - 1)
                ReDim mafHigh(nSize - 1)
                ReDim mafLow(nSize - 1)
                ReDim mafClose(nSize - 1)
                ReDim mafVolume(nSize - 1)
                ReDim madDate(nSize - 1)
                ReDim malTBO(nSize - 1)
                ReDim mafOpenInt(nSize - 1)
            End If

        Finally
            moDataLock.ReleaseWriterLock()
        End Try

    End Sub


    ''' <summary>
    ''' The manager fills the four ByRef outputs from nType and this series' identity.
    ''' </summary>
    Private Sub GetConfirmingSymbolOT(ByVal nType As enuDPConfirmation, ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As enuSymbolType)

        moDPMgr.GetConfirmingSymbolOT(nType, msSymbol, msCountry, msExchange, mnSymbolType, sSymbol, sCountry, sExchange, nSymbolType)

    End Sub


    ''' <summary>
    ''' Finds a record by TBO with a one-entry cache that suits sequential access: the cached record
    ''' and the one after it are tried before a full binary search. The Static variable lives per
    ''' instance, and a cached value of 0 or -1 fails the checks so the search runs. The writer lock
    ''' serializes updates to the cached index.
    ''' </summary>
    Private Function FindTBO(ByVal lTBO As Integer, ByVal bExactMatch As Boolean) As Integer
        Static mlCacheRecNumTBO As Integer

        ' Find record with specified TBO value using cache if possible
        moDataLock.AcquireWriterLock(TIMEOUT)
        Try

            If mlCacheRecNumTBO > 0 And mlCacheRecNumTBO <= mlNumRec - 1 Then
                ' cache variable populated, check to see if cached record is the one we're looking for
                If malTBO(mlCacheRecNumTBO) = lTBO Then
                    Return mlCacheRecNumTBO
                End If
            End If

            If mlCacheRecNumTBO > 0 And mlCacheRecNumTBO + 1 <= mlNumRec - 1 Then
                ' cache variable populated, check to see if record after cache is the one we're looking for
                If malTBO(mlCacheRecNumTBO + 1) = lTBO Then
                    mlCacheRecNumTBO = mlCacheRecNumTBO + 1
                    Return mlCacheRecNumTBO
                End If
            End If

            ' cache variable not populated or cache is not in the vicinity, perform full binary search
            mlCacheRecNumTBO = FindTBOBinarySearch(lTBO, 0, mlNumRec - 1, False)
            ' The search result is cached even when it is only the nearest earlier record or -1.
            Return mlCacheRecNumTBO
        Finally
            moDataLock.ReleaseWriterLock()
        End Try
    End Function


    ''' <summary>
    ''' Recursive binary search over malTBO between nStart and nEnd, which must be ascending.
    ''' Without exact matching an empty range returns nStart - 1, the last index whose TBO is below
    ''' lTBO. The midpoint conversion rounds halves to even (2.5 to 2, 3.5 to 4) and so stays inside
    ''' the range.
    ''' </summary>
    Private Function FindTBOBinarySearch(ByVal lTBO As Integer, ByVal nStart As Integer, ByVal nEnd As Integer, ByVal bExactMatch As Boolean) As Integer
        ' Get record with specified TBO value via binarysearch
        moDataLock.AcquireReaderLock(TIMEOUT)
        Try
            If nEnd < nStart Then
                Return CType(IIf(bExactMatch, -1, nStart - 1), Integer)
            End If

            Dim lMid As Integer = CType((nEnd + nStart) / 2, Integer)

            If lTBO < malTBO(lMid) Then
                Return FindTBOBinarySearch(lTBO, nStart, lMid - 1, bExactMatch)
            ElseIf lTBO > malTBO(lMid) Then
                Return FindTBOBinarySearch(lTBO, lMid + 1, nEnd, bExactMatch)
            Else
                Return lMid
            End If
        Finally
            moDataLock.ReleaseReaderLock()
        End Try
    End Function

    ''' <summary>
    ''' Same recursion over madDate with the half-second tolerance: a close enough date returns
    ''' lMid, otherwise plain date comparison picks the half. Example: records at 09:00, 10:00 and
    ''' 11:00 with a target of 10:00:00.4 match record 1.
    ''' </summary>
    Private Function FindDateBinarySearch(ByVal dDate As Date, ByVal lStart As Integer, ByVal lEnd As Integer, ByVal bExactMatch As Boolean) As Integer
        moDataLock.AcquireReaderLock(TIMEOUT)
        Try
            Dim lMid As Integer

            If lEnd < lStart Then Return CType(IIf(bExactMatch, -1, lStart - 1), Integer)

            ' get record mid way between lStart and lEnd
            lMid = CType((lEnd + lStart) / 2, Integer)

            ' Comparing OLE Automation values, which count days, lets DATE_EPSILON be a fraction
            ' of a day.
            If Math.Abs(dDate.ToOADate - madDate(lMid).ToOADate) < DATE_EPSILON Then
                Return lMid
            ElseIf dDate < madDate(lMid) Then
                Return FindDateBinarySearch(dDate, lStart, lMid - 1, bExactMatch)
            ElseIf dDate > madDate(lMid) Then
                Return FindDateBinarySearch(dDate, lMid + 1, lEnd, bExactMatch)
            End If
        Finally
            moDataLock.ReleaseReaderLock()
        End Try
    End Function

    ''' <summary>
    ''' Same cache scheme as FindTBO, but the cache test uses exact Date equality, so a date that
    ''' matches only within the half-second tolerance always goes through the binary search.
    ''' </summary>
    Private Function FindDate(ByVal dDate As Date, ByVal bExactMatch As Boolean) As Integer
        Static mlCacheRecNumDate As Integer

        moDataLock.AcquireWriterLock(TIMEOUT)
        Try

            If mlCacheRecNumDate > 0 And mlCacheRecNumDate <= mlNumRec - 1 Then
                ' cache variable populated, check to see if cached record is the one we're looking for
                If madDate(mlCacheRecNumDate) = dDate Then
                    Return mlCacheRecNumDate
                End If
            End If

            If mlCacheRecNumDate > 0 And mlCacheRecNumDate + 1 <= mlNumRec - 1 Then
                ' cache variable populated, check to see if record after cache is the one we're looking for
                If madDate(mlCacheRecNumDate + 1) = dDate Then
                    mlCacheRecNumDate = mlCacheRecNumDate + 1
                    Return mlCacheRecNumDate
                End If
            End If

            ' cache variable not populated or cache is not in the vicinity, perform full binary search
            mlCacheRecNumDate = FindDateBinarySearch(dDate, 0, mlNumRec - 1, False)

            Return mlCacheRecNumDate
        Finally
            moDataLock.ReleaseWriterLock()
        End Try

    End Function

    ''' <summary>
    ''' Clips isolated spikes from lStartRec (at least 1) to the second-last record, comparing each
    ''' bar with limits from the bar before it. A price outside the limits is replaced only when the
    ''' next bar's same price is inside them, so a one-bar spike goes but a move that lasts stays.
    ''' Opens fall back to the previous close, highs and lows to the previous high and low, closes
    ''' to the bar's own open.
    ''' </summary>
    Private Sub FilterData(ByVal lStartRec As Integer)
        Dim l As Integer
        Dim fHiLimit As Single
        Dim fLoLimit As Single

        moDataLock.AcquireWriterLock(TIMEOUT)

        Try

            ' if filtering always start at first record of dp to ensure we get correct base rec
            ' in case records were removed from start of dp data
            If lStartRec <= 0 Then lStartRec = 1

            For l = lStartRec To mlNumRec - 2                                              'mlNumRec-1 used in algo, mlNumRec-2 is max to be processed
                fHiLimit = mafHigh(l - 1) * (1 + RANGELIMIT)                            'take base record for the algo as the record before the one being processed
                ' Because the loop runs forward, the base record has already been filtered in the
                ' previous pass.
                fLoLimit = mafLow(l - 1) * (1 - RANGELIMIT)

                ' filter O H L or C if it is outside of the previous bars HiLimit or LoLimit AND the next bar contains a valid value for that price.

                If mafOpen(l) > fHiLimit Or mafOpen(l) < fLoLimit Then
                    ' Example: previous high 100 and low 90 give limits 150 and 45; an open of 400
                    ' followed by an open of 98 becomes the previous close, while 400 followed by
                    ' 410 stays.
                    If (mafOpen(l + 1) < fHiLimit And mafOpen(l + 1) > fLoLimit) Then
                        ' out of range and next record in range
                        mafOpen(l) = mafClose(l - 1)
                    End If
                End If

                If mafHigh(l) > fHiLimit Or mafHigh(l) < fLoLimit Then
                    If (mafHigh(l + 1) < fHiLimit And mafHigh(l + 1) > fLoLimit) Then
                        ' out of range and next record in range
                        mafHigh(l) = mafHigh(l - 1)
                    End If
                End If

                If mafLow(l) > fHiLimit Or mafLow(l) < fLoLimit Then
                    If (mafLow(l + 1) < fHiLimit And mafLow(l + 1) > fLoLimit) Then
                        ' out of range and next record in range
                        mafLow(l) = mafLow(l - 1)
                    End If
                End If

                ' The close falls back to this bar's open, which may itself have just been
                ' replaced above.
                If mafClose(l) > fHiLimit Or mafClose(l) < fLoLimit Then
                    If (mafClose(l + 1) < fHiLimit And mafClose(l + 1) > fLoLimit) Then
                        ' out of range and next record in range
                        mafClose(l) = mafOpen(l)
                    End If
                End If

                ' To avoid AmiBroker screen messages add this after performing filtering
                mafHigh(l) = MaxFilter(mafLow(l), MaxFilter(mafClose(l), MaxFilter(mafHigh(l), mafOpen(l))))
                ' After these two lines high is the largest and low the smallest of the four
                ' prices: open 10, high 9, low 8 and close 11 give high 11 and low 8.
                mafLow(l) = MinFilter(mafLow(l), MinFilter(mafClose(l), MinFilter(mafHigh(l), mafOpen(l))))
            Next

            ' Filter last record
            If mlNumRec > 0 Then
                ' The last record has no following bar to confirm a spike, so it gets only the
                ' high and low widening.
                l = mlNumRec - 1
                mafHigh(l) = MaxFilter(mafLow(l), MaxFilter(mafClose(l), MaxFilter(mafHigh(l), mafOpen(l))))
                mafLow(l) = MinFilter(mafLow(l), MinFilter(mafClose(l), MinFilter(mafHigh(l), mafOpen(l))))
            End If
        Finally
            moDataLock.ReleaseWriterLock()
        End Try
    End Sub

    ''' <summary>
    ''' Larger of two Singles, giving the second when they are equal; IIf boxes both into Object and
    ''' CType unboxes the result.
    ''' </summary>
    Private Function MaxFilter(ByVal fArg1 As Single, ByVal fArg2 As Single) As Single
        Dim fResult As Single

        fResult = CType(IIf(fArg1 > fArg2, fArg1, fArg2), Single)
        Return fResult
    End Function

    ''' <summary>
    ''' Smaller of two Singles, giving the second when they are equal; counterpart of MaxFilter.
    ''' </summary>
    Private Function MinFilter(ByVal fArg1 As Single, ByVal fArg2 As Single) As Single
        Dim fResult As Single

        fResult = CType(IIf(fArg1 < fArg2, fArg1, fArg2), Single)
        Return fResult
    End Function

    ''' <summary>
    ''' Folds one tick into the series. Ticks outside the session are ignored unless the trade
    ''' period covers all sessions, and ticks whose trade date is before the last record are ignored
    ''' too. A tick whose found record is not earlier than its trade date updates record mlNumRec -
    ''' 1; any other tick starts a new bar.
    ''' </summary>
    Private Sub ProcessTick(ByVal dTickTime As Date, ByVal fPrice As Single, ByVal fVolume As Single, ByRef nNumBarsAdded As Integer)
        Dim lCBarRecNum As Integer
        Dim dTradeDate As Date

        ' process tick
        ' tick is outside of session so can be ignored
        If moTradePeriodPC.AllSessions = False AndAlso _
        moTradePeriodPC.InSession(dTickTime) = False Then Exit Sub

        ' The session check above runs before the lock is taken; only the trade period is
        ' consulted there.
        moDataLock.AcquireWriterLock(TIMEOUT)

        Try
            mbDirty = True

            ' date is in session so convert tick's clock time to trade date
            ' this needs to be done to ensure tick is assigned to correct bar when session spans
            ' trading days eg ICE Gas Oil which open on day one and closes 11:30am day two.
            ' Tick times between 11:30pm day one and 11:30am day two must be in the same
            ' day of price data
            dTradeDate = moTradePeriodPC.MakeTradeDate(dTickTime)

            If mlNumRec > 0 Then
                ' get date of last record
                If dTradeDate < madDate(mlNumRec - 1) Then
                    ' tick is before the last record so just ignore it - can't process bars
                    ' into the middle of a series so we'd just ignore it anyway
                    Exit Sub
                End If
            End If

            ' tick date is valid so try to find matching record in dp
            lCBarRecNum = FindDate(dTradeDate, False)

            ' A found record dated no earlier than the tick's trade date means the tick belongs to
            ' the current bar; a later trade date falls through to a new bar.
            If lCBarRecNum >= 0 Then
                If dTradeDate <= madDate(lCBarRecNum) Then
                    ' tick is in range so is processed into the bar
                    Call FilterTick(fPrice)
                    ' The price extends the bar's high and low, becomes its close and adds to its
                    ' volume; the open stays from the bar's first tick.
                    If fPrice > mafHigh(mlNumRec - 1) Then mafHigh(mlNumRec - 1) = fPrice
                    If fPrice < mafLow(mlNumRec - 1) Then mafLow(mlNumRec - 1) = fPrice
                    mafClose(mlNumRec - 1) = fPrice
                    mafVolume(mlNumRec - 1) = mafVolume(mlNumRec - 1) + fVolume
                    Exit Sub                                    ' even though bar added temporarily don't increment nNumBarsAdded
                End If
            End If

            ' record not found so must be last record or end of dp (bar time > end time)
            Call ResizeArrays(True, mlNumRec + 1)
            ' Growing by a single slot per new bar keeps capacity equal to the count on this path.
            mlNumRec = mlNumRec + 1
            nNumBarsAdded = nNumBarsAdded + 1

            mafOpen(mlNumRec - 1) = fPrice
            mafHigh(mlNumRec - 1) = fPrice
            mafLow(mlNumRec - 1) = fPrice
            mafClose(mlNumRec - 1) = fPrice
            mafVolume(mlNumRec - 1) = fVolume
            madDate(mlNumRec - 1) = dTradeDate            ' day of bar
            ' New bars carry zero open interest.
            mafOpenInt(mlNumRec - 1) = 0

            ' Starting one bar back lets ProcessDP assign TBO numbers, recheck order and
            ' spike-filter the previous bar against the new one before calculations rerun from
            ' there; on a one-record series the start of -1 becomes 0.
            ProcessDP(True, True, mlNumRec - 2, False)

        Finally
            moDataLock.ReleaseWriterLock()
        End Try

    End Sub


    ''' <summary>
    ''' Replaces a tick above 1.5 times the last high or below half the last low with the last
    ''' close. Example: high 100, low 90 and close 95 give limits 150 and 45, so a tick at 200
    ''' becomes 95. It needs at least one record, which ProcessTick has made sure of by the time it
    ''' calls this.
    ''' </summary>
    Private Sub FilterTick(ByRef fPrice As Single)

        moDataLock.AcquireReaderLock(TIMEOUT)

        Try

            ' Apply limit filter to tick
            Dim hiLimit As Single = mafHigh(mlNumRec - 1) * 1.5
            Dim loLimit As Single = mafLow(mlNumRec - 1) * 0.5

            If fPrice > hiLimit Or fPrice < loLimit Then
                fPrice = mafClose(mlNumRec - 1)
            End If

        Finally
            moDataLock.ReleaseReaderLock()
        End Try

    End Sub

    Public Overloads Property Name() As String
        Get
            'Suggested implementation Get Name

            Const sPROC As String = "Get Name"
            Dim sTrace As String = String.Empty
            Try

                Return msName

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
        Set(ByVal Value As String)
            msName = Value
        End Set
    End Property

    Public Overloads Property Group() As String
        Get
            'Suggested implementation Get Group

            Const sPROC As String = "Get Group"
            Dim sTrace As String = String.Empty
            Try

                Return msGroup

            Catch ex As System.Exception When _
            modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
            End Try

        End Get
        Set(ByVal Value As String)
            msGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps only the last lNumRec records, shifted to the front, then trims the arrays. Returns
    ''' False when lNumRec is not below the count. Example: ten records kept at seven give an offset
    ''' of 3, so old record 3 becomes record 0. Asking for 0 empties the series. Calculations are
    ''' not rerun.
    ''' </summary>
    Public Function ReduceData(ByVal lNumRec As Integer) As Boolean
        Const sPROC As String = "ReduceData"
        Dim lRecOffset As Integer

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                If lNumRec >= mlNumRec Then Return False

                lRecOffset = mlNumRec - lNumRec

                Dim lRec As Integer
                ' rotate array to leave the last lNumRec elements on the beginning of the array
                For lRec = 0 To lNumRec - 1
                    mafOpen(lRec) = mafOpen(lRec + lRecOffset)
                    mafHigh(lRec) = mafHigh(lRec + lRecOffset)
                    mafLow(lRec) = mafLow(lRec + lRecOffset)
                    mafClose(lRec) = mafClose(lRec + lRecOffset)
                    mafVolume(lRec) = mafVolume(lRec + lRecOffset)
                    madDate(lRec) = madDate(lRec + lRecOffset)
                    malTBO(lRec) = malTBO(lRec + lRecOffset)
                    mafOpenInt(lRec) = mafOpenInt(lRec + lRecOffset)
                Next
                mlNumRec = lNumRec

                Call ResizeArrays(True, lNumRec)
                Return True

            Finally
                moDataLock.ReleaseWriterLock()
            End Try
        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function

    ''' <summary>
    ''' Merges a block of new bars and returns how many records the series gained, which is negative
    ''' when a replacing block is shorter than the old series. AdjustData first validates and
    ''' compacts the block and computes its TBO numbers. If the series is empty or the block starts
    ''' before the first stored bar, the block replaces the series outright; otherwise each bar is
    ''' compared with the current last record: same date overwrites it, later date appends, earlier
    ''' date is dropped.
    ''' </summary>
    Public Function AddBarsToDP(ByVal nNumBars As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef adDate() As Date, ByRef afOpenInt() As Single) As Integer
        Const sPROC As String = "AddBarsToDP"
        Dim lNumRecDp As Integer
        Dim lNumBars As Integer
        Dim bFirstBarBefore As Boolean
        Dim lNumBarsAdded As Integer
        Dim alTBO() As Integer

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                ' Returns 0 without work for an empty block or when periodicity is -1 or 255 or
                ' compression is not positive.
                If nNumBars <= 0 Or mnPeriodicity = CType(-1, enuPeriodicity) Or mnPeriodicity = CType(255, enuPeriodicity) Or mnCompression <= 0 Then Exit Function

                ' Sized to the incoming count; AdjustData fills it with the TBO numbers of the
                ' bars it keeps.
                ReDim alTBO(nNumBars - 1)

                mafAdjustOpenInt = afOpenInt
                Call AdjustData(nNumBars, afOpen, afHigh, afLow, afClose, afVolume, adDate, alTBO)
                mafAdjustOpenInt = Nothing

                ' AdjustData rejected every incoming bar.
                If nNumBars <= 0 Then Exit Function

                lNumRecDp = mlNumRec

                If mlNumRec <= 0 Then
                    bFirstBarBefore = True
                ElseIf adDate(0) < madDate(0) Then
                    bFirstBarBefore = True
                End If

                ' Replacement adopts the incoming arrays by reference, including their unused tail
                ' past nNumBars; ProcessDP below trims that tail because it validates.
                If bFirstBarBefore = True Then

                    lNumBarsAdded = nNumBars
                    If nNumBars < mlNumRec Then
                        mlNumRec = nNumBars
                    End If

                    mafOpen = afOpen
                    mafHigh = afHigh
                    mafLow = afLow
                    mafClose = afClose
                    mafVolume = afVolume
                    madDate = adDate
                    malTBO = alTBO
                    mafOpenInt = afOpenInt
                    mlNumRec = nNumBars

                Else

                    ' Room for every incoming bar to be appended; slots left unused are trimmed
                    ' later by ProcessDP when bars were added.
                    Call ResizeArrays(True, mlNumRec + nNumBars)

                    For lNumBars = 0 To nNumBars - 1

                        ' Example: last stored bar Jan 5 and incoming Jan 5, Jan 6, Jan 4: Jan 5
                        ' is overwritten, Jan 6 appended, and Jan 4, now compared with Jan 6,
                        ' dropped, so one record is added.
                        If adDate(lNumBars) = madDate(mlNumRec + lNumBarsAdded - 1) Then
                            mafOpen(mlNumRec + lNumBarsAdded - 1) = afOpen(lNumBars)
                            mafHigh(mlNumRec + lNumBarsAdded - 1) = afHigh(lNumBars)
                            mafLow(mlNumRec + lNumBarsAdded - 1) = afLow(lNumBars)
                            mafClose(mlNumRec + lNumBarsAdded - 1) = afClose(lNumBars)
                            mafVolume(mlNumRec + lNumBarsAdded - 1) = afVolume(lNumBars)
                            mafOpenInt(mlNumRec + lNumBarsAdded - 1) = afOpenInt(lNumBars)
                            malTBO(mlNumRec + lNumBarsAdded - 1) = alTBO(lNumBars)

                        ElseIf adDate(lNumBars) > madDate(mlNumRec + lNumBarsAdded - 1) Then
                            mafOpen(mlNumRec + lNumBarsAdded) = afOpen(lNumBars)
                            mafHigh(mlNumRec + lNumBarsAdded) = afHigh(lNumBars)
                            mafLow(mlNumRec + lNumBarsAdded) = afLow(lNumBars)
                            mafClose(mlNumRec + lNumBarsAdded) = afClose(lNumBars)
                            mafVolume(mlNumRec + lNumBarsAdded) = afVolume(lNumBars)
                            madDate(mlNumRec + lNumBarsAdded) = adDate(lNumBars)
                            mafOpenInt(mlNumRec + lNumBarsAdded) = afOpenInt(lNumBars)
                            malTBO(mlNumRec + lNumBarsAdded) = alTBO(lNumBars)
                            lNumBarsAdded = lNumBarsAdded + 1
                        End If
                    Next
                    mlNumRec = mlNumRec + lNumBarsAdded
                End If

                ' When no record was added, for example when only the last bar was overwritten,
                ' ProcessDP is not called, so no validation or recalculation runs here.
                If lNumBarsAdded > 0 Then
                    Call ProcessDP(False, True, mlNumRec - lNumBarsAdded, False)
                End If

                ' calculate number of records added
                AddBarsToDP = mlNumRec - lNumRecDp

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    ''' <summary>
    ''' Validates and compacts incoming bars in place with a read index lBar and a write index
    ''' lBarNew that never passes it, so no unread bar is overwritten. Failed bars are dropped; a
    ''' bar with the same TBO as the previous kept bar is merged into it, and one with a lower TBO
    ''' is dropped. nNumBars returns the kept count and alTBO their TBOs. No lock is taken; only
    ''' caller arrays and mafAdjustOpenInt change.
    ''' </summary>
    Public Sub AdjustData(ByRef nNumBars As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef adDate() As Date, ByRef alTBO() As Integer)
        Const sPROC As String = "AdjustData"
        Dim bOK As Boolean
        Dim dDateTemp As Date
        Dim dDateTemp2 As Date
        Dim lTBOTemp As Integer
        Dim lBar As Integer
        Dim lBarNew As Integer

        Dim sTrace As String = String.Empty
        Try


            For lBar = 0 To nNumBars - 1


                ' adjust date

                ' make sure that time records are end of day
                bOK = True

                ' make sure daily bars contain zero time and weekly bars contain the date of the last trading day
                If mnPeriodicity <> enuPeriodicity.Intraday AndAlso _
                mnPeriodicity <> enuPeriodicity.Tick Then

                    ' Only dates with no time of day go through AdjustDailyDate, and a failure
                    ' there drops the bar; a non-intraday bar carrying a time goes straight to
                    ' ValidateDate.
                    If adDate(lBar).TimeOfDay.Ticks = 0 Then
                        ' date only included with correct time
                        If moTradePeriodPC.AdjustDailyDate(adDate(lBar), False, dDateTemp2) = True Then
                            adDate(lBar) = dDateTemp2
                        Else
                            bOK = False
                        End If
                    End If
                End If

                If bOK = True Then

                    ' make sure date is within session
                    If moTradePeriodPC.ValidateDate(adDate(lBar), dDateTemp, lTBOTemp) = False Then
                        bOK = False
                    Else
                        ' Check to see if the bar is part of the previous bar which will happen
                        ' when importing weekly bars from MS. The data will have some range of dates
                        ' e.g. DD-MMM-YYYY .. DD-MMM_YYYY but only the first (monday) date.
                        ' Also can happen when saving daily data to weekly and some trading periods
                        ' in the session were missing resulting in the last days date not being
                        ' the last day of the week.
                        ' If bar TBO equals the previous bar replace the previous bar (merge the two)
                        ' If bar TBO number is less than the previous record again delete the bar
                        ' For monthly bars if the bar was imported with some other date e.g. 21/02/2006
                        ' then that will be the date saved. Just remember that you should import with 
                        ' a date that can always be validated, using month and year as grouping should 
                        ' not be an issue.

                        If lBarNew > 0 Then
                            ' Merging keeps the first bar's open, takes the higher high and lower
                            ' low, adds the volumes and takes the later close and open interest,
                            ' with the new normalized date. Example: two bars with TBO 50 become
                            ' one; a following bar with TBO 49 is dropped and one with 51 is kept.
                            If lTBOTemp = alTBO(lBarNew - 1) Then
                                ' bar is part of previous bar so merge into last record
                                adDate(lBarNew - 1) = dDateTemp
                                ' merge high, low, volume, close
                                If afHigh(lBar) > afHigh(lBarNew - 1) Then afHigh(lBarNew - 1) = afHigh(lBar)
                                If afLow(lBar) < afLow(lBarNew - 1) Then afLow(lBarNew - 1) = afLow(lBar)
                                afVolume(lBarNew - 1) = afVolume(lBarNew - 1) + afVolume(lBar)
                                afClose(lBarNew - 1) = afClose(lBar)
                                ' Open interest is compacted only while AddBarsToDP has set
                                ' mafAdjustOpenInt; a direct call to this Sub leaves the caller's
                                ' open interest array as it was.
                                If Not mafAdjustOpenInt Is Nothing Then mafAdjustOpenInt(lBarNew - 1) = mafAdjustOpenInt(lBar)
                                ' don't process bar as it is now merged
                                bOK = False
                            ElseIf lTBOTemp <= alTBO(lBarNew - 1) Then
                                ' bar is earlier than last record without same TBO number so don't process bar
                                bOK = False
                            End If
                        End If

                        If bOK = True Then
                            ' date OK, so adjust parameters and copy into output arrays
                            adDate(lBarNew) = dDateTemp
                            alTBO(lBarNew) = lTBOTemp

                            afOpen(lBarNew) = afOpen(lBar)
                            afHigh(lBarNew) = afHigh(lBar)
                            afLow(lBarNew) = afLow(lBar)
                            afClose(lBarNew) = afClose(lBar)
                            afVolume(lBarNew) = afVolume(lBar)
                            If Not mafAdjustOpenInt Is Nothing Then mafAdjustOpenInt(lBarNew) = mafAdjustOpenInt(lBar)

                            lBarNew = lBarNew + 1
                        End If
                    End If
                End If
            Next

            ' set output so number of records is the number of records with valid dates
            nNumBars = lBarNew

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes every record from lStartRec to the end and trims the arrays; a start outside the
    ''' records does nothing. ProcessDP then runs with neither TBO nor validation work, so only
    ''' calculations rerun from the new last record. Example: ten records and lStartRec 6 leave six,
    ''' recalculated from record 5.
    ''' </summary>
    Public Sub DeleteData(ByVal lStartRec As Integer)
        Const sPROC As String = "DeleteData"
        Dim lNumRecRemoved As Integer

        Dim sTrace As String = String.Empty
        Try

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                If lStartRec >= mlNumRec Or lStartRec < 0 Then
                    Exit Sub
                End If

                lNumRecRemoved = mlNumRec - lStartRec

                If lNumRecRemoved <= 0 Then
                    Exit Sub
                End If

                ' reduce number of records
                mlNumRec = mlNumRec - lNumRecRemoved
                Call ResizeArrays(True, mlNumRec)
                Call ProcessDP(False, False, (mlNumRec) - 1, False)

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Feeds ticks one at a time through ProcessTick and returns the number of new bars started,
    ''' with the same refusal conditions as AddBarsToDP. Each ProcessTick call takes the lock
    ''' itself, so other threads can run between ticks. The three arrays need at least nTicks
    ''' entries.
    ''' </summary>
    Public Function ProcessTicks(ByRef adTimes() As Date, ByRef afPrices() As Single, ByRef afVolume() As Single, ByVal nTicks As Integer) As Integer
        Const sPROC As String = "ProcessTicks"
        Dim lTick As Integer
        Dim nNumBarsAdded As Integer

        Dim sTrace As String = String.Empty
        Try

            If nTicks <= 0 Or mnPeriodicity = CType(-1, enuPeriodicity) Or mnPeriodicity = CType(255, enuPeriodicity) Or mnCompression <= 0 Then Exit Function

            For lTick = 0 To nTicks - 1
                Call ProcessTick(adTimes(lTick), afPrices(lTick), afVolume(lTick), nNumBarsAdded)
            Next

            ProcessTicks = nNumBarsAdded

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function


    ''' <summary>
    ''' Drops cached calculations, disposing those that implement IDisposable. With bIncludeNative
    ''' False the ZigZags and TrendLines calculations stay and all others go. Keys are gathered
    ''' first because a SortedList cannot be changed while its Values are being enumerated.
    ''' </summary>
    Public Overrides Sub RemoveCalculations(ByVal bIncludeNative As Boolean)
        Const sPROC As String = "RemoveCalculations"
        Dim sTrace As String = String.Empty
        Try

            Dim sColKeys As New Specialized.StringCollection
            Dim oCalc As INSCalculations
            Dim sKey As String

            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                For Each oCalc In mcolCalculations.Values
                    If bIncludeNative = True OrElse _
                    (Not TypeOf oCalc Is CCalc_DPZigZags AndAlso _
                    Not TypeOf oCalc Is CCalc_DPTrendLines) _
                    Then
                        sColKeys.Add(oCalc.UniqueID)
                        If TypeOf oCalc Is IDisposable Then
                            CType(oCalc, IDisposable).Dispose()
                        End If
                    End If
                Next

                If bIncludeNative = True Then
                    ' With bIncludeNative every entry was disposed above, so clearing the list
                    ' drops them all at once.
                    mcolCalculations.Clear()
                Else
                    For Each sKey In sColKeys
                        mcolCalculations.Remove(sKey)
                    Next
                End If

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Empties the series and its calculation cache but keeps identity, trade period and manager,
    ''' so the object can be filled again afterwards; AddBar's first bar then reallocates at
    ''' mnInitialSize.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        Const sPROC As String = "Dispose"
        Dim sTrace As String = String.Empty


        Try
            moDataLock.AcquireWriterLock(TIMEOUT)
            Try

                ' Assigning Nothing to an Integer gives 0.
                mlNumRec = Nothing

                mafOpen = Nothing
                ' Each array ends up empty rather than Nothing, so ArrClose and the other copies
                ' return zero-length arrays afterwards.
                ReDim mafOpen(-1)

                mafHigh = Nothing
                ReDim mafHigh(-1)

                mafLow = Nothing
                ReDim mafLow(-1)

                mafClose = Nothing
                ReDim mafClose(-1)

                mafVolume = Nothing
                ReDim mafVolume(-1)

                madDate = Nothing
                ReDim madDate(-1)

                mafOpenInt = Nothing
                ReDim mafOpenInt(-1)

                malTBO = Nothing
                ReDim malTBO(-1)

                ' RemoveCalculations takes the writer lock again on this thread.
                Call RemoveCalculations(True)

                ' Reset so the next OHLC read computes the flag anew.
                mbOHLC = True
                mbOHLCCalculated = False

            Finally
                moDataLock.ReleaseWriterLock()
            End Try

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Sub

#Region "Functions to create spread dp"
    ''' <summary>
    ''' Instance entry point that forwards to the Shared CreateSpreadDP; this instance's own data
    ''' plays no part.
    ''' </summary>
    Public Function CreateSpreadDpVB60(ByVal oDP1 As IOTDP, ByVal oDP2 As IOTDP, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriod As enuPeriodicity, ByVal nOperator As Integer, ByVal fWeight1 As Single, ByVal fWeight2 As Single, ByVal oDPMgr As IOTDPMgr) As ObroVia.IOTDP
        'Suggested implementation Public Function CreateSpreadDp 

        Const sPROC As String = "Initialize"
        Dim sTrace As String = String.Empty
        Try

            Return CreateSpreadDP(oDP1, oDP2, sSymbol, nSymbolType, nPeriod, nOperator, fWeight1, fWeight2, oDPMgr)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Builds a new weekly or monthly series combining two series of that periodicity record by
    ''' record on shared dates, using nOperator and the two weights. Returns Nothing for other
    ''' periodicities, an empty input, a periodicity mismatch, or no common start or end date. The
    ''' result takes country, exchange and trade period from oDP1, tick size 0 and compression 1,
    ''' and ProcessDP finally computes its TBO numbers, removes records out of sequence and clips
    ''' spikes.
    ''' </summary>
    Public Shared Function CreateSpreadDP(ByVal oDP1 As IOTDP, ByVal oDP2 As IOTDP, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriod As enuPeriodicity, ByVal nOperator As Integer, ByVal fWeight1 As Single, ByVal fWeight2 As Single, ByVal oDPMgr As IOTDPMgr) As ObroVia.IOTDP
        Const sPROC As String = "CreateSpreadDP"
        Dim sTrace As String = String.Empty
        Dim bOK As Boolean

        Dim dStartDate As Date
        Dim dEndDate As Date

        Dim lDP1Rec As Integer
        Dim lDP2Rec As Integer
        Dim lDP1StartRec As Integer
        Dim lDP2StartRec As Integer
        Dim lDP1EndRec As Integer
        Dim lDP2EndRec As Integer
        Dim lSpreadDpRec As Integer

        Dim fClose As Single
        Dim fHigh As Single
        Dim fLow As Single
        Dim fOpen As Single
        Dim fVolume As Single

        Try

            Dim oSpreadDp As New CDP

            lDP1StartRec = 0
            lDP2StartRec = 0
            lDP1EndRec = 0
            lDP2EndRec = 0
            lSpreadDpRec = 0

            If nPeriod <> enuPeriodicity.Weekly AndAlso _
                nPeriod <> enuPeriodicity.Monthly Then
                Return Nothing
            End If

            If oDP1.NumRec < 1 OrElse oDP2.NumRec < 1 Then
                Return Nothing
            End If

            If oDP1.Periodicity <> nPeriod OrElse oDP2.Periodicity <> nPeriod Then
                Return Nothing
            End If

            ' work out start and end date
            dStartDate = TIIf(oDP1.Date(0) > oDP2.Date(0), oDP1.Date(0), oDP2.Date(0))
            dEndDate = TIIf(oDP1.Date(oDP1.NumRec - 1) < oDP2.Date(oDP2.NumRec - 1), oDP1.Date(oDP1.NumRec - 1), oDP2.Date(oDP2.NumRec - 1))

            '  initialize spread dp
            oSpreadDp.Initialize(sSymbol, oDP1.Country, oDP1.Exchange, nSymbolType, 0, nPeriod, 1, oDP1.TradePeriodPC, oDPMgr, Nothing, Nothing)

            ' find common start date of dp's
            Do While lDP1StartRec < oDP1.NumRec AndAlso _
                lDP2StartRec < oDP2.NumRec AndAlso oDP1.Date(lDP1StartRec) <> oDP2.Date(lDP2StartRec)

                ' The series whose date is earlier steps forward until both show the same date or
                ' one runs out: dates 3, 5, 7 and 5, 7 meet at 5 after one step.
                If oDP1.Date(lDP1StartRec) < oDP2.Date(lDP2StartRec) Then
                    lDP1StartRec = lDP1StartRec + 1
                Else
                    lDP2StartRec = lDP2StartRec + 1
                End If
            Loop

            If oDP1.Date(lDP1StartRec) = oDP2.Date(lDP2StartRec) Then
                lDP1Rec = lDP1StartRec
                lDP2Rec = lDP2StartRec
            Else
                ' no common start date, shouldn't happen, so can't create ca
                Return Nothing
            End If

            ' find common end date across dp
            lDP1EndRec = oDP1.NumRec - 1
            lDP2EndRec = oDP2.NumRec - 1
            Do While lDP1EndRec >= 0 AndAlso _
                lDP1EndRec >= lDP1StartRec AndAlso _
                lDP2EndRec >= 0 AndAlso _
                lDP2EndRec >= lDP2StartRec AndAlso _
                oDP1.Date(lDP1EndRec) <> oDP2.Date(lDP2EndRec)

                ' Mirror walk backwards from both last records to the latest shared date, never
                ' going below the start records.
                If oDP1.Date(lDP1EndRec) > oDP2.Date(lDP2EndRec) Then
                    lDP1EndRec = lDP1EndRec - 1
                Else
                    lDP2EndRec = lDP2EndRec - 1
                End If
            Loop

            If oDP1.Date(lDP1EndRec) = oDP2.Date(lDP2EndRec) _
                AndAlso lDP1EndRec >= lDP1StartRec _
                AndAlso lDP2EndRec >= lDP2StartRec _
                Then
                lDP1Rec = lDP1EndRec
                lDP2Rec = lDP2EndRec
            Else
                ' no common end date, shouldn't happen, so can't create a SP
                Return Nothing
            End If

            ' extend spread dp so it can hold the max number of records
            oSpreadDp.SetNumRec(Math.Min(lDP2EndRec - lDP2StartRec, lDP1EndRec - lDP1StartRec) + 1)
            If oSpreadDp.NumRec <= 0 Then
                Return Nothing
            End If

            lDP1Rec = lDP1StartRec
            lDP2Rec = lDP2StartRec

            ' loop forward through both dp's working out ab etc.
            Do While lDP1Rec <= lDP1EndRec AndAlso lDP2Rec <= lDP2EndRec

                ' On a date mismatch only the series that is behind advances, up to its first date
                ' at or after the other's, and the pair at those indices is then combined.
                If oDP1.Date(lDP1Rec) <> oDP2.Date(lDP2Rec) Then

                    ' two dates not equal, so increment lower to match larger
                    If oDP1.Date(lDP1Rec) < oDP2.Date(lDP2Rec) Then
                        Do Until lDP1Rec > lDP1EndRec OrElse _
                            oDP1.Date(lDP1Rec) >= oDP2.Date(lDP2Rec)
                            lDP1Rec = lDP1Rec + 1
                        Loop
                    Else
                        Do Until lDP2Rec > lDP2EndRec OrElse _
                            oDP1.Date(lDP1Rec) <= oDP2.Date(lDP2Rec)
                            lDP2Rec = lDP2Rec + 1
                        Loop
                    End If
                End If

                ' The record's date comes from oDP1 for operators 1, 2, 4 and 5 and from oDP2 for
                ' 3 and 6.
                Select Case nOperator
                    Case SPREAD_OP_ADDAB                     '1
                        If lSpreadDpRec < oSpreadDp.NumRec Then
                            oSpreadDp.SetDate(lSpreadDpRec, oDP1.ArrDate(lDP1Rec))
                            ' Example: opens 10 and 4 with weights 2 and 3 give 10 * 2 + 4 * 3 =
                            ' 32.
                            fOpen = oDP1.Open(lDP1Rec) * fWeight1 + oDP2.Open(lDP2Rec) * fWeight2
                            fHigh = oDP1.High(lDP1Rec) * fWeight1 + oDP2.High(lDP2Rec) * fWeight2
                            fLow = oDP1.Low(lDP1Rec) * fWeight1 + oDP2.Low(lDP2Rec) * fWeight2
                            fClose = oDP1.Close(lDP1Rec) * fWeight1 + oDP2.Close(lDP2Rec) * fWeight2
                            fVolume = oDP1.Volume(lDP1Rec) * fWeight1 + oDP2.Volume(lDP2Rec) * fWeight2
                        End If
                    Case SPREAD_OP_SUBAB                    '2
                        If lSpreadDpRec < oSpreadDp.NumRec Then
                            oSpreadDp.SetDate(lSpreadDpRec, oDP1.ArrDate(lDP1Rec))
                            fOpen = oDP1.Open(lDP1Rec) * fWeight1 - oDP2.Open(lDP2Rec) * fWeight2
                            fHigh = oDP1.High(lDP1Rec) * fWeight1 - oDP2.High(lDP2Rec) * fWeight2
                            fLow = oDP1.Low(lDP1Rec) * fWeight1 - oDP2.Low(lDP2Rec) * fWeight2
                            fClose = oDP1.Close(lDP1Rec) * fWeight1 - oDP2.Close(lDP2Rec) * fWeight2
                            fVolume = oDP1.Volume(lDP1Rec) * fWeight1 - oDP2.Volume(lDP2Rec) * fWeight2
                        End If
                    Case SPREAD_OP_SUBBA                    '3
                        If lSpreadDpRec < oSpreadDp.NumRec Then
                            oSpreadDp.SetDate(lSpreadDpRec, oDP2.ArrDate(lDP2Rec))
                            fOpen = oDP2.Open(lDP2Rec) * fWeight2 - oDP1.Open(lDP1Rec) * fWeight1
                            fHigh = oDP2.High(lDP2Rec) * fWeight2 - oDP1.High(lDP1Rec) * fWeight1
                            fLow = oDP2.Low(lDP2Rec) * fWeight2 - oDP1.Low(lDP1Rec) * fWeight1
                            fClose = oDP2.Close(lDP2Rec) * fWeight2 - oDP1.Close(lDP1Rec) * fWeight1
                            fVolume = oDP2.Volume(lDP2Rec) * fWeight2 - oDP1.Volume(lDP1Rec) * fWeight1
                        End If
                    Case SPREAD_OP_MULTAB                   '4
                        If lSpreadDpRec < oSpreadDp.NumRec Then
                            oSpreadDp.SetDate(lSpreadDpRec, oDP1.ArrDate(lDP1Rec))
                            ' A zero volume in the second series gives 0 directly.
                            fOpen = oDP1.Open(lDP1Rec) * fWeight1 * oDP2.Open(lDP2Rec) * fWeight2
                            fHigh = oDP1.High(lDP1Rec) * fWeight1 * oDP2.High(lDP2Rec) * fWeight2
                            fLow = oDP1.Low(lDP1Rec) * fWeight1 * oDP2.Low(lDP2Rec) * fWeight2
                            fClose = oDP1.Close(lDP1Rec) * fWeight1 * oDP2.Close(lDP2Rec) * fWeight2
                            If oDP2.Volume(lDP2Rec) <> 0 Then
                                fVolume = oDP1.Volume(lDP1Rec) * fWeight1 * oDP2.Volume(lDP2Rec) * fWeight2
                            Else
                                fVolume = 0
                            End If
                        End If
                    Case SPREAD_OP_DIVAB                    '5
                        If lSpreadDpRec < oSpreadDp.NumRec Then
                            oSpreadDp.SetDate(lSpreadDpRec, oDP1.ArrDate(lDP1Rec))
                            ' Evaluated left to right as ((A * w1) / B) * w2: opens 10 and 4 with
                            ' weights 2 and 3 give 20 / 4 * 3 = 15, not 20 / 12.
                            fOpen = oDP1.Open(lDP1Rec) * fWeight1 / oDP2.Open(lDP2Rec) * fWeight2
                            fHigh = oDP1.High(lDP1Rec) * fWeight1 / oDP2.High(lDP2Rec) * fWeight2
                            fLow = oDP1.Low(lDP1Rec) * fWeight1 / oDP2.Low(lDP2Rec) * fWeight2
                            fClose = oDP1.Close(lDP1Rec) * fWeight1 / oDP2.Close(lDP2Rec) * fWeight2
                            fVolume = oDP1.Volume(lDP1Rec) * fWeight1 / oDP2.Volume(lDP2Rec) * fWeight2
                            ' Volume is recomputed with a zero check, so a zero divisor volume
                            ' yields 0 in place of the Single division result.
                            If oDP2.Volume(lDP2Rec) <> 0 Then
                                fVolume = oDP1.Volume(lDP1Rec) * fWeight1 / oDP2.Volume(lDP2Rec) * fWeight2
                            Else
                                fVolume = 0
                            End If
                        End If
                    Case SPREAD_OP_DIVBA                    '6
                        If lSpreadDpRec < oSpreadDp.NumRec Then
                            oSpreadDp.SetDate(lSpreadDpRec, oDP2.ArrDate(lDP2Rec))
                            ' Same left-to-right evaluation with the roles swapped, ((B * w2) / A)
                            ' * w1.
                            fOpen = oDP2.Open(lDP2Rec) * fWeight2 / oDP1.Open(lDP1Rec) * fWeight1
                            fHigh = oDP2.High(lDP2Rec) * fWeight2 / oDP1.High(lDP1Rec) * fWeight1
                            fLow = oDP2.Low(lDP2Rec) * fWeight2 / oDP1.Low(lDP1Rec) * fWeight1
                            fClose = oDP2.Close(lDP2Rec) * fWeight2 / oDP1.Close(lDP1Rec) * fWeight1
                            If oDP1.Volume(lDP1Rec) <> 0 Then
                                fVolume = oDP2.Volume(lDP2Rec) * fWeight2 / oDP1.Volume(lDP1Rec) * fWeight1
                            Else
                                fVolume = 0
                            End If
                        End If
                End Select

                '  add spread dp record
                Call oSpreadDp.SetPrice(lSpreadDpRec, fOpen, fHigh, fLow, fClose, fVolume, 0)
                lSpreadDpRec = lSpreadDpRec + 1

                ' Both indices advance together after each combined record.
                lDP1Rec = lDP1Rec + 1
                lDP2Rec = lDP2Rec + 1
            Loop

            bOK = True

            ' Dates taken from the inputs are validated here, records not strictly later than the
            ' one before are removed and the arrays are trimmed to the count.
            Call oSpreadDp.ProcessDP(True, True, 0, False)

            Return oSpreadDp

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try
    End Function

    ''' <summary>
    ''' Instance entry point that forwards to the Shared CreateCCDP; this instance's own data plays
    ''' no part.
    ''' </summary>
    Public Function CreateCCDPVB60(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByVal oTP As INSTradePeriodPC, ByVal nPeriod As enuPeriodicity, ByRef atContracts() As ObroVia.TypeCCSymbol, ByVal nMethod As Integer, ByVal oDPMgr As IOTDPMgr) As ObroVia.IOTDP
        'Suggested implementation Public Function CreateCCDP

        Const sPROC As String = "Initialize"
        Dim sTrace As String = String.Empty
        Try

            Return CreateCCDP(sSymbol, nSymbolType, oTP, nPeriod, atContracts, nMethod, oDPMgr)

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function


    ''' <summary>
    ''' Stitches the contracts in atContracts, in array order, into one weekly or monthly series
    ''' using trade period oTP, tick size 0 and compression 1. Each contract contributes its records
    ''' dated after the last output date and not after its fnDate, so contracts hand over at their
    ''' fnDate. With nMethod 1 each handover back-adjusts all output so far by the close difference
    ''' between the next contract and the current one. Returns Nothing for other periodicities or
    ''' any contract of another periodicity.
    ''' </summary>
    Public Shared Function CreateCCDP(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByVal oTP As INSTradePeriodPC, ByVal nPeriod As enuPeriodicity, ByVal atContracts() As ObroVia.TypeCCSymbol, ByVal nMethod As Integer, ByVal oDPMgr As IOTDPMgr) As ObroVia.IOTDP
        Const sPROC As String = "CreateCCDp"
        Dim sTrace As String = String.Empty
        Dim lNumContracts As Integer
        Dim lDpRec As Integer
        Dim lOuputDpRec As Integer
        Dim lContract As Integer
        Dim dLastOutputDpDate As Date
        Dim fAdjustor As Single

        Dim lOffset As Integer
        Dim lTempRec As Integer

        Try

            Dim oSpreadDp As New CDP

            lContract = 0
            lOuputDpRec = 0
            dLastOutputDpDate = Nothing

            If nPeriod <> enuPeriodicity.Weekly AndAlso _
                nPeriod <> enuPeriodicity.Monthly Then
                Return Nothing
            End If

            ' An empty atContracts fails at atContracts(0) when the series is initialized below.
            lNumContracts = atContracts.Length

            For lContract = 0 To lNumContracts - 1
                If atContracts(lContract).dp.Periodicity <> nPeriod Then
                    Return Nothing
                End If
            Next

            ' initialize spread dp
            oSpreadDp.Initialize(sSymbol, atContracts(0).dp.Country, atContracts(0).dp.Exchange, nSymbolType, 0, nPeriod, 1, oTP, oDPMgr, Nothing, Nothing)

            ' extend spread dp so it can hold the max number of records
            oSpreadDp.SetNumRec(DEF_CC_DP_SIZE)

            For lContract = 0 To lNumContracts - 1
                With atContracts(lContract)

                    If .dp.NumRec > 0 Then
                        For lDpRec = 0 To .dp.NumRec - 1
                            ' Records after the contract's fnDate belong to the next contract, so
                            ' the scan stops there.
                            If .dp.Date(lDpRec) > .fnDate Then
                                Exit For
                            End If

                            ' Capacity doubles when full: 200, then 400, then 800 records.
                            If lOuputDpRec >= oSpreadDp.NumRec Then
                                oSpreadDp.SetNumRec(oSpreadDp.NumRec * 2)
                            End If

                            ' A Date compared with Nothing is compared with the default date, so
                            ' this seeds the last output date once from the first contract that
                            ' has data; the strict comparison next then starts output at that
                            ' contract's second record.
                            If dLastOutputDpDate = Nothing AndAlso _
                                .dp.NumRec > 0 Then
                                dLastOutputDpDate = .dp.Date(0)
                            End If

                            ' Dates at or before the last output date are skipped, which removes
                            ' the overlap between consecutive contracts.
                            If .dp.Date(lDpRec) > dLastOutputDpDate Then

                                oSpreadDp.SetDate(lOuputDpRec, .dp.Date(lDpRec))

                                oSpreadDp.SetPrice(lOuputDpRec, .dp.Open(lDpRec), .dp.High(lDpRec), .dp.Low(lDpRec), .dp.Close(lDpRec), .dp.Volume(lDpRec), .dp.OpenInt(lDpRec))

                                dLastOutputDpDate = .dp.Date(lDpRec)

                                ' close is on new contract on next record - need to back adjust price
                                If lDpRec < .dp.NumRec - 1 AndAlso _
                                    .dp.Date(lDpRec + 1) > .fnDate AndAlso _
                                    nMethod <> 0 AndAlso _
                                    lContract < lNumContracts - 1 _
                                    Then
                                    ' Reached at a contract's last contributing record when a
                                    ' later contract exists and nMethod is not 0. The next
                                    ' contract's handover record is its last one dated on or
                                    ' before fnDate, and the adjustor is its close minus the
                                    ' current close, or 0 when no such record is found.
                                    fAdjustor = 0
                                    For lTempRec = 0 To atContracts(lContract + 1).dp.NumRec - 1

                                        If atContracts(lContract + 1).dp.Date(lTempRec) <= .fnDate AndAlso _
                                            lTempRec < atContracts(lContract + 1).dp.NumRec - 1 AndAlso _
                                            atContracts(lContract + 1).dp.Date(lTempRec + 1) > .fnDate Then

                                            fAdjustor = atContracts(lContract + 1).dp.Close(lTempRec) - .dp.Close(lDpRec)
                                            ' Pushing the loop variable past its end stops the For
                                            ' loop after the first match.
                                            lTempRec = atContracts(lContract + 1).dp.NumRec + 1

                                        End If
                                    Next

                                    If nMethod = 1 AndAlso fAdjustor <> 0 Then
                                        ' Example: a current close of 100 and a next-contract
                                        ' close of 103 add 3 to open, high, low and close of every
                                        ' record written so far, including the current one; volume
                                        ' and open interest stay.
                                        For lOffset = 0 To lOuputDpRec
                                            Call oSpreadDp.SetPrice(lOffset, oSpreadDp.Open(lOffset) + fAdjustor, oSpreadDp.High(lOffset) + fAdjustor, oSpreadDp.Low(lOffset) + fAdjustor, oSpreadDp.Close(lOffset) + fAdjustor, oSpreadDp.Volume(lOffset), oSpreadDp.OpenInt(lOffset))
                                        Next
                                    End If
                                End If

                                lOuputDpRec = lOuputDpRec + 1

                            End If
                        Next

                    End If

                End With

            Next

            ' shrink CCDP array size back to its real size
            oSpreadDp.SetNumRec(lOuputDpRec)

            ' ProcessDP computes TBO numbers for the stitched dates, validates their order and
            ' trims the arrays to the count.
            Call oSpreadDp.ProcessDP(True, True, 0, False)

            Return oSpreadDp

        Catch ex As System.Exception When _
        modOTError.FilterNativeException(Marshal.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace)
        End Try

    End Function

#End Region


End Class
