' Time-based indicator functions. Each one reads the bars of the current SymbolData and returns a
' Single array with one value per record, in the same order as SymbolData.ArrDate().
' NumBarsSinceOpen and BeforeSessionClose use the daily trade period to find each bar's session
' open or close. The calendar functions only read fields of each bar's Date. Every function shares
' the same Try block, whose exception filter passes the native exception pointers to modOTError
' before the error is logged. ParameterInfo is a small value type holding one parameter's name,
' type and value.
Imports ObroVia

Partial Public Module _modIndicators

    <Editor.COTLanguageFunctions(), _
    Editor.CProperty("NumBarsSinceOpen", "", "Time", _
    "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function NumBarsSinceOpen() As Single()
        ' sStackTrace starts empty and is passed to the exception filter. Whatever it holds after
        ' that is appended below the managed stack trace in the logged message.
        Dim sStackTrace As String = String.Empty

        Try
            ' Takes a local reference from _modMain, whereas the other functions here use
            ' SymbolData directly.
            Dim SymbolData As CNSDPBase = _modMain.SymbolData

            ' tpMain uses the chart's own periodicity and compression. It is used only in the
            ' fallback below, to convert the session open into the same TBO units as the bars.
            Dim tpMain As INSTradePeriodPC = SymbolData.TradePeriod(SymbolData.Periodicity, SymbolData.Compression)
            Dim tpDaily As INSTradePeriodPC = SymbolData.TradePeriod(enuPeriodicity.avDaily, 1)

            Dim adtBarOpen As Date() = SymbolData.ArrDate()

            Dim anResult() As Single = New Single(SymbolData.NumRec - 1) {}

            For nBarBO As Integer = 0 To SymbolData.NumRec - 1

                ' The daily trade period turns each bar's date into dtSessionOpen, which is then
                ' searched for among the loaded records.
                Dim dtSessionOpen As Date = tpDaily.MakeTradeDate(adtBarOpen(nBarBO))
                Dim nBarInside As Integer = SymbolData.FindRecordByDate(dtSessionOpen)

                ' A non-negative index means a loaded record matches the session open. For
                ' example, if the open is record 10 and the current bar is record 13, the result
                ' is 13 - 10 = 3, and a bar sitting on the open gets 0.
                If nBarInside >= 0 Then
                    anResult(nBarBO) = nBarBO - nBarInside
                Else
                    ' With no matching record, the count comes from the difference between this
                    ' bar's TBO and the session open converted by tpMain. This still gives a value
                    ' when FindRecordByDate returns a negative index.
                    anResult(nBarBO) = SymbolData.TBO(nBarBO) - tpMain.ConvertDateToTBO(dtSessionOpen)
                End If
            Next

            Return anResult

        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            ' The When filter runs before the stack unwinds, so GetExceptionPointers still sees
            ' the live exception; if the filter returns False, the exception goes to the caller.
            ' After logging, control leaves the function without a Return, so the caller receives
            ' Nothing instead of an array.
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function

#Region "Time functions"
	<Editor.COTLanguageFunctions()> <Editor.CProperty("BarYear", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarYear() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            ' When NumRec is 0, this declares out(-1), a zero-length array, and the loop does not
            ' run. Each Integer date field is widened to Single.
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                out(i) = arrTime(i).Year
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
	<Editor.COTLanguageFunctions()> <Editor.CProperty("BarMonth", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarMonth() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Months run from 1 to 12.
                out(i) = arrTime(i).Month
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
	<Editor.COTLanguageFunctions()> <Editor.CProperty("BarDayOfMonth", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarDayOfMonth() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Day of the month, from 1 to 31.
                out(i) = arrTime(i).Day
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
	<Editor.COTLanguageFunctions()> <Editor.CProperty("BarDayOfWeek", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarDayOfWeek() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Stores the numeric DayOfWeek value, where Sunday is 0 and Saturday is 6.
                out(i) = arrTime(i).DayOfWeek
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
	<Editor.COTLanguageFunctions()> _
    <Editor.CProperty("BarDayOfYear", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarDayOfYear() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Day of the year, from 1 to 365, or up to 366 in a leap year.
                out(i) = arrTime(i).DayOfYear
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
	<Editor.COTLanguageFunctions()> <Editor.CProperty("BarHour", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarHour() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Hour on the 24-hour clock, from 0 to 23.
                out(i) = arrTime(i).Hour
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
	<Editor.COTLanguageFunctions()> <Editor.CProperty("BarMinute", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    Public Function BarMinute() As Single()
        Dim sStackTrace As String = String.Empty

        Try
            Dim arrTime As Date() = SymbolData.ArrDate()
            Dim out(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Minutes run from 0 to 59.
                out(i) = arrTime(i).Minute
            Next i


            Return out
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function
#End Region

#Region "SESSION Close"
    <Editor.CProperty("BeforeSessionClose", "", "Time", "0, 30", "", "", Editor.CProperty.enuLongsShorts.avConstant)> _
    <Editor.COTLanguageFunctions()> _
    Public Function BeforeSessionClose(ByVal nHourPrior As Integer, ByVal nMinutePrior As Integer) As Single()
        Dim sStackTrace As String = String.Empty
        Try
            ' Only the daily trade period is used here, to get each bar's session close.
            Dim tp As INSTradePeriodPC = SymbolData.TradePeriod(enuPeriodicity.avDaily, 1)

            ' The offset is built from the two parameters. Minutes above 59 roll over into hours,
            ' so (0, 90) equals 1 hour 30 minutes.
            Dim dateNow As TimeSpan = New TimeSpan(nHourPrior, nMinutePrior, 0)


            ' The array starts at all zeros, and only flagged bars are set to -1.
            Dim vars(SymbolData.NumRec - 1) As Single
            Dim dates As Date() = SymbolData.ArrDate()
            For i As Integer = 0 To SymbolData.NumRec - 1
                Dim tThisSessionClose As Date = tp.MakeCloseDate(dates(i))
                ' Keeps only the close's hour and minute, dropping its date and seconds, so the
                ' test below compares times of day.
                Dim tCloseTime As TimeSpan = New TimeSpan(tThisSessionClose.Hour, tThisSessionClose.Minute, 0)

                Dim tNowTime As TimeSpan = dates(i).TimeOfDay

                ' A bar is flagged when its time plus the offset is still earlier than the close.
                ' With close 16:00 and offset 0:30, a 15:00 bar (15:30 < 16:00) gets -1, and a
                ' 15:45 bar (16:15) stays 0. The sum can pass 24 hours: a 23:50 bar plus 0:30 is
                ' 24:20, so it is never flagged.
                If (tNowTime.Add(dateNow) < tCloseTime) Then

                    vars(i) = -1
                End If
            Next

            Return vars
        Catch exc As Exception When _
        modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, False)
        End Try
    End Function

#End Region

    Public Structure ParameterInfo
        Public nType As enuParamType
        Public sName As String
        Public sValue As String
        Public nValue As Single

        ''' <summary>
        ''' Sets only the name and type. sValue stays Nothing and nValue stays 0 until assigned.
        ''' </summary>
        Public Sub New(ByVal sName As String, ByVal nType As enuParamType)
            Me.sName = sName
            Me.nType = nType
        End Sub
    End Structure

End Module
