' OptionsTrader Signals Object

Imports System.Runtime.InteropServices
Imports ObroVia

''' <summary>
''' Signals live in parallel arrays indexed alike. Slot k of each holds one signal's value, record,
''' zone, plot price and execution price. Only the first mnNumSignals slots are live, and mnNumAlloc
''' is the capacity.
''' </summary>
<ComClass("B94D2B63-0520-49FE-87FA-C551B835A44F", "C41D4936-AE4E-4E00-9440-05DE8C4116F5")> Public Class CSignals
    Inherits CSignalsExBase

    Private mnNumSignals As Integer   ' Number of signals in list
    Private mnNumAlloc As Integer     ' Number of allocated slots for signals
    Private manSignals() As enuSignals  ' List of signals the system has decided
    Private manRecordNumbers() As Integer  ' Record # of each entry
    Private manZone() As enuPCDChartZone ' Zone
    Private mafPlotAtValues() As Single ' Price to plot value at on chart
    Private mafExecutionValues() As Single
    Private mnAcceptableSignals As enumAcceptableSignals = enumAcceptableSignals.Both

    Public Sub SetPCDChartZone(ByVal anZones() As enuPCDChartZone)
        Dim sErrSource As String = String.Empty ' Assume the error source is unknown
        Try
            ' Resizes the zone array to the input's length, never below the allocated capacity, and
            ' copies the values, so later changes to the caller's array do not show here. A Nothing
            ' input throws.
            If manZone Is Nothing Then
                ReDim manZone(Math.Max(anZones.Length, mnNumAlloc) - 1)
            ElseIf manZone.Length <> anZones.Length Then
                ReDim manZone(Math.Max(anZones.Length, mnNumAlloc) - 1)
            End If
            Array.Copy(anZones, manZone, anZones.Length)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
        End Try
    End Sub

    Private Sub AddSignal_Private(ByVal nSignal As enuSignals, ByVal nRecordNumber As Integer, ByVal fPlotAtValue As Single, ByVal fExecutionValue As Single, ByVal nZone As enuPCDChartZone)
        ' Signals outside the allowed direction are dropped before anything is stored, so they
        ' never become LastSignal.
        If mnAcceptableSignals = enumAcceptableSignals.LongOnly And nSignal = enuSignals.Short Then Return
        If mnAcceptableSignals = enumAcceptableSignals.ShortOnly And nSignal = enuSignals.Buy Then Return

        If mnNumSignals + 1 > mnNumAlloc Then
            ' Out of space for signals.  Double allocated size
            mnNumAlloc = mnNumAlloc * 2 + 10
            ReDim Preserve manSignals(mnNumAlloc - 1)
            ReDim Preserve manRecordNumbers(mnNumAlloc - 1)
            ReDim Preserve manZone(mnNumAlloc - 1)
            ReDim Preserve mafPlotAtValues(mnNumAlloc - 1)
            ReDim Preserve mafExecutionValues(mnNumAlloc - 1)
        End If

        ' Add a new signal
        Dim nCurrent As enuSignals
        ' Only the low two bits are compared. LastSignal is read before the new slot is written,
        ' so it is the previous stored signal.
        Dim nAdd As enuSignals = CType(nSignal And 7, enuSignals)
        nCurrent = CType(LastSignal And 3, enuSignals)
        ' The full value is stored only when the low bits flip between 1 and 2, or for
        ' LoseMoreFromHere. Otherwise only the low three bits (long, short, exit) are stored.
        If (nCurrent = 2 And nAdd = 1) Or (nCurrent = 1 And nAdd = 2) Or nSignal = enuSignals.LoseMoreFromHere Then
            ' Add entry signals to walk forward in signal list.  Close is always next if long/short reverse
            manSignals(mnNumSignals) = nSignal
        Else
            ' Entry right behind opposite.  Must be a close
            manSignals(mnNumSignals) = nAdd
        End If
        manRecordNumbers(mnNumSignals) = nRecordNumber
        mafPlotAtValues(mnNumSignals) = fPlotAtValue
        mafExecutionValues(mnNumSignals) = fExecutionValue
        manZone(mnNumSignals) = nZone
        ' The count goes up last, so a throw above leaves the list length unchanged.
        mnNumSignals += 1
    End Sub

    Public Overrides Sub AddSignal(ByVal nSignal As enuSignals, ByVal nRecordNumber As Integer)
        Dim sErrSource As String = String.Empty ' Assume the error source is unknown
        Try
            ' None is ignored. Plot price 0 and zone ValueNotSet are stored.
            If nSignal = enuSignals.None Then Exit Sub
            AddSignal_Private(nSignal, nRecordNumber, 0, 0, enuPCDChartZone.ValueNotSet)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
        End Try
    End Sub

    Public Overrides Sub AddSignal(ByVal nSignal As enuSignals, fValue As Single, ByVal nRecordNumber As Integer)
        ' Post entry price at same time.
        Dim sErrSource As String = String.Empty ' Assume the error source is unknown
        Try
            ' The execution price is stored and the plot price is left at 0.
            AddSignal_Private(nSignal, nRecordNumber, 0, fValue, enuPCDChartZone.ValueNotSet)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
        End Try
    End Sub

    Public Overrides Sub AddSignalToPlot(ByVal nSignal As enuSignals, ByVal nRec As Integer, ByVal fPlotAtValue As Single, ByVal nZone As enuPCDChartZone)
        Dim sErrSource As String = String.Empty ' Assume the error source is unknown
        Try
            ' None and LoseMoreFromHere are never plotted. The execution price is stored as 0.
            If nSignal = enuSignals.None Or nSignal = enuSignals.LoseMoreFromHere Then Exit Sub

            AddSignal_Private(nSignal, nRec, fPlotAtValue, 0, nZone)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property LastSignal() As enuSignals
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                If mnNumSignals = 0 Then Return enuSignals.None
                Return manSignals(mnNumSignals - 1)
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Resets the signals list - removes all existing signals in list.
    ''' </summary>
    Public Overrides Sub Reset()
        Dim sErrSource As String = String.Empty ' Assume the error source is unknown
        Try
            mnNumSignals = 0
            ' Capacity 1 with slot 0 ready, so the first add needs no growth and the second grows
            ' to 12.
            mnNumAlloc = 1
            ReDim manSignals(0)     ' List of signals the system has decided
            ReDim manRecordNumbers(0)
            ReDim manZone(0)
            ReDim mafPlotAtValues(0)  ' Price to plot value at on chart
            ReDim mafExecutionValues(0)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fixes array size for array property returns.
    ''' </summary>
    Private Sub FixArraySize()
        ' Trims every array to exactly mnNumSignals so returned arrays carry no spare slots; with
        ' zero signals they become empty. The next add then grows again. Before any add or Reset,
        ' the count and capacity are both 0, so the arrays stay Nothing and are returned as
        ' Nothing.
        If mnNumSignals = mnNumAlloc Then Exit Sub
        mnNumAlloc = mnNumSignals ' Re-alloc so when called from VB, can't add additional signals behind our back
        ReDim Preserve manSignals(mnNumAlloc - 1)     ' List of signals the system has decided
        ReDim Preserve manRecordNumbers(mnNumAlloc - 1)
        ReDim Preserve manZone(mnNumAlloc - 1)
        ReDim Preserve mafPlotAtValues(mnNumAlloc - 1)  ' Price to plot value at on chart
        ReDim Preserve mafExecutionValues(mnNumAlloc - 1)
    End Sub

    Public Overrides ReadOnly Property NumberOfSignals() As Integer
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                Return mnNumSignals
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
    End Property

    ''' <summary>
    '''   Rules:
    ''' Entry:
    ''' Ent -> (Exit) -> Ent
    ''' Ent -> None
    ''' Enter on next day's open - easy!
    ''' </summary>
    Public Overrides Function GetNextTrade(ByVal nStartRec As Integer, ByRef nEntryRec As Integer, ByRef nExitRec As Integer, ByRef nNextEntryRec As Integer, ByRef nLastExitRec As Integer, ByRef fEntryValue As Single, ByRef bLong As Boolean) As Boolean
        Dim sErrSource As String = String.Empty ' Assume the error source is unknown
        Try
            Dim i As Integer
            ' Scans from the first signal on every call, so the caller must pass back
            ' nNextEntryRec and nLastExitRec to move on. Example: records 5, 8, 9 holding 1, 4, 2,
            ' starting from 0 and 0. The first call gives a long entry 5, exit 8 and True. The
            ' next call gives a short entry 9 with exit 9 and False.
            For i = 0 To mnNumSignals - 1
                If (manRecordNumbers(i) >= nNextEntryRec) Then
                    ' Only stored values of exactly 1 (long) or 2 (short) count as entries.
                    ' Entries stored with higher bits do not match.
                    If (manSignals(i) = 1) Or (manSignals(i) = 2) Then
                        bLong = manSignals(i) = 1
                        nEntryRec = manRecordNumbers(i)
                        ' Moves past this entry so the next call finds a later one.
                        nNextEntryRec = nEntryRec + 1
                        fEntryValue = mafExecutionValues(i)
                        ' Now look for next exit
                        i += 1
                        While i < mnNumSignals
                            ' The exit is the first stored 4 after the entry whose record is
                            ' beyond the previous exit.
                            If (manRecordNumbers(i) > nLastExitRec) And (manSignals(i) = 4) Then
                                nExitRec = manRecordNumbers(i)
                                nLastExitRec = nExitRec
                                Return True
                            End If
                            i += 1
                        End While
                        ' With no exit found, an entry on the list's last record means the
                        ' position is still open. False is returned with the exit equal to the
                        ' entry.
                        If nEntryRec = manRecordNumbers(mnNumSignals - 1) Then
                            ' Just entered position
                            nExitRec = nEntryRec
                            Return False
                        Else
                            ' Always take a one day trade
                            nExitRec = nEntryRec + 1
                            Return True
                        End If
                    End If
                End If
            Next i
            ' With no entry at or after nNextEntryRec, the function returns False and the ByRef
            ' values are left unchanged.
            Exit Function
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
        End Try
    End Function

    Public Overrides ReadOnly Property ArrRecordNumbers() As Integer()
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                FixArraySize()
                ' The live array is returned, not a copy, so edits by the caller change the list.
                ' The other array properties behave the same.
                Return manRecordNumbers
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property ArrSignals() As enuSignals()
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                FixArraySize()
                Return manSignals
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property ArrZone() As enuPCDChartZone()
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                FixArraySize()
                Return manZone
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property ArrPlotAtValues() As Single()
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                FixArraySize()
                Return mafPlotAtValues
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
    End Property

    Public Overrides Property AcceptableSignals() As enumAcceptableSignals
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                Return mnAcceptableSignals
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
        Set(ByVal nAcceptableSignals As enumAcceptableSignals)
            ' Applies only to later adds. Signals already stored are kept.
            mnAcceptableSignals = nAcceptableSignals
        End Set
    End Property
End Class
