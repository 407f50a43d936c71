' Holds the helpers and shared state used while loading and saving databases. Text from
' fixed-length C buffers is cut at its null and trimmed, and text bound for SQL literals is
' escaped through ReplaceChar. The ADOX helpers each build a new Catalog on the caller's open
' connection to inspect or extend the schema. AddField formats date defaults with DateFormatToUS.
' Two structures carry the options a file import needs.
Option Strict On
Option Explicit On

Imports ObroVia

Module modGeneral

    '--------------------------------------------------------------------------------
    ' Global declarations

    Public gsPath As String

    ' Global Testing of CLSNirvana
    Public gbTestCLSNirvana As Boolean

    '--------------------------------------------------------------------------------
    ' Standard Objects

    Public goAsciiEnconding As New System.Text.ASCIIEncoding
    ''' <summary>
    ''' These two start as Nothing; nothing in this module assigns them.
    ''' </summary>
    Public goMouse As ObroVia.INSMouse
    Public goTZMgr As ObroVia.INSTimeZoneMgr

    '--------------------------------------------------------------------------------
    ' Generic string manipulation for loading Databases

    Public Function CString2VB(ByVal s1 As String) As String

        Dim nPos As Integer

        ' InStr is 1-based and returns 0 when no null is present, so the cut only happens if one
        ' exists. For example, "ABC  " followed by a null and "xyz" becomes "ABC" once the tail is
        ' dropped and Trim runs.
        nPos = InStr(s1, vbNullChar)

        If nPos > 0 Then

            s1 = Microsoft.VisualBasic.Left(s1, nPos - 1)

        End If

        CString2VB = Trim(s1)

    End Function

    '--------------------------------------------------------------------------------
    ' GetAttr / wrapper to avoid the obvious errors

    Public Function SafeGetAttr(ByVal sPath As String) As FileAttribute

        ' Wrapper to avoid various getattr problems

        Try

            ' Normal is assigned first so that if GetAttr throws, for a missing path for instance,
            ' the function still returns Normal instead of an unset value.
            SafeGetAttr = FileAttribute.Normal

            SafeGetAttr = GetAttr(sPath)

        Catch ex As Exception

            ' purposely ignoring everything

            Err.Clear()

        End Try

    End Function

    '--------------------------------------------------------------------------------
    ' ReplaceChar replaces a character or string, another character or string.

#Disable Warning IDE1006 ' Naming Styles
    Public Sub ReplaceChar(ByRef sStr As String, ByVal sChar As String, ByVal sReplace As String, ByVal nCompareMode As CompareMethod, ByVal bAll As Boolean)
#Enable Warning IDE1006 ' Naming Styles

        Dim nStart As Integer
        Dim sTemp As String
        Dim nIterations As Integer

        nStart = InStr(1, sStr, sChar, nCompareMode)

        ' The 200 limit only grows in the bAll branch, so it caps at 200 replacements when every
        ' search restarts at position 1. That matters when sReplace itself contains sChar, since
        ' the restart would otherwise find the new text again and again.
        Do While nStart > 0 And nIterations < 200 ' 200 just to avoid the endless loop if there is an error

            sTemp = Microsoft.VisualBasic.Left(sStr, nStart - 1)
            sTemp = sTemp & sReplace
            sTemp = sTemp & Mid(sStr, nStart + Len(sChar))

            sStr = sTemp

            If bAll = True Then
                nStart = InStr(1, sStr, sChar, nCompareMode)
                nIterations = nIterations + 1
            Else
                ' Here the search resumes just past the inserted text, so the text that was put in
                ' is never matched again and each later occurrence is still replaced. For example,
                ' "a'b'c" with "'" to "''" becomes "a''b'c", the search restarts at 4, and the
                ' result is "a''b''c".
                nStart = InStr(nStart + Len(sReplace), sStr, sChar, nCompareMode)
            End If

        Loop

    End Sub

    '--------------------------------------------------------------------------------
    ' SQLFixup

    Public Function SQLFixup(ByVal sStr As String) As String

        ' Each quote becomes a closing quote, a Chr(39) concatenation and a reopening quote.
        ' "O'Neil" becomes "O' & Chr(39)  & 'Neil". The quote pass runs first so that the quotes
        ' added by the pipe pass are not escaped again.
        ReplaceChar(sStr, "'", "' & Chr(39)  & '", CompareMethod.Binary, False)
        ReplaceChar(sStr, "|", "' & Chr(124)  & '", CompareMethod.Binary, False)

        SQLFixup = sStr

    End Function

    '--------------------------------------------------------------------------------
    ' Generic DB functions

    Public Function TableExists(ByVal oConnection As ADODB.Connection, ByVal sTable As String) As Boolean

        Dim oADOXCat As New ADOX.Catalog
        Dim nIndex As Integer
        Dim bFound As Boolean

        oADOXCat.ActiveConnection = oConnection

        ' Names are compared ignoring case. An empty catalog, or no match, leaves bFound False.
        For nIndex = 0 To oADOXCat.Tables.Count - 1

            If StrComp(oADOXCat.Tables.Item(nIndex).Name, sTable, CompareMethod.Text) = 0 Then

                bFound = True

                Exit For

            End If

        Next

        TableExists = bFound

    End Function

    Public Function FieldExists(ByVal oConnection As ADODB.Connection, ByVal sTable As String, ByVal sField As String) As Boolean

        Dim oADOXCat As New ADOX.Catalog
        Dim nColumnIndex As Integer
        Dim nTableIndex As Integer
        Dim bFound As Boolean

        oADOXCat.ActiveConnection = oConnection

        For nTableIndex = 0 To oADOXCat.Tables.Count - 1

            If StrComp(oADOXCat.Tables.Item(nTableIndex).Name, sTable, CompareMethod.Text) = 0 Then

                ' Once the table name matches, its columns are reached through Tables.Item by
                ' name, not by the index that matched.
                For nColumnIndex = 0 To oADOXCat.Tables.Item(sTable).Columns.Count - 1

                    If StrComp(oADOXCat.Tables.Item(sTable).Columns.Item(nColumnIndex).Name, sField, CompareMethod.Text) = 0 Then

                        bFound = True

                        ' The jump leaves both loops at once on the first match.
                        GoTo cleanup

                    End If

                Next

            End If

        Next

cleanup:
        FieldExists = bFound

    End Function

    Public Sub AddField(ByVal oConnection As ADODB.Connection,
    ByVal sTable As String,
    ByVal sFieldName As String,
    ByVal nType As ADODB.DataTypeEnum,
    ByVal bNullable As Boolean,
    ByVal bAllowZeroLength As Boolean,
    ByVal vDefault As Object,
    ByVal sDescription As String)

        Dim oADOXCat As New ADOX.Catalog
        Dim oADOXCol As New ADOX.Column

        oADOXCat.ActiveConnection = oConnection
        ' ADOX exposes provider properties such as Description and the Jet OLEDB ones only after
        ' the column has a ParentCatalog, so this must come before those assignments.
        oADOXCol.ParentCatalog = oADOXCat

        oADOXCol.Name = sFieldName

        ' The ADODB value is reused as the ADOX type on the assumption that both enums give the
        ' same numbers to the same types.
        oADOXCol.Type = CType(nType, ADOX.DataTypeEnum)

        oADOXCol.Properties("Description").Value = sDescription

        oADOXCol.Properties("Nullable").Value = bNullable

        oADOXCol.Properties("Jet OLEDB:Allow Zero Length").Value = bAllowZeroLength

        ' A date default supplied as text is parsed with CDate and rewritten in month-first form.
        ' A default that is already a Date is not caught here and falls through to the last branch
        ' unchanged.
        If nType = ADODB.DataTypeEnum.adDate And TypeOf vDefault Is String Then

            oADOXCol.Properties("Default").Value = DateFormatToUS(CDate(vDefault))

        ElseIf nType = ADODB.DataTypeEnum.adBoolean Then

            oADOXCol.Properties("Default").Value = CBool(vDefault)

        Else

            oADOXCol.Properties("Default").Value = vDefault

        End If

        ' The column is only created when it is appended to the named table. Any property that
        ' fails earlier leaves the schema untouched.
        oADOXCat.Tables.Item(sTable).Columns.Append(oADOXCol)

    End Sub

    '--------------------------------------------------------------------------------
    ' DateFormatToUS

    Public Function DateFormatToUS(ByVal dDate As Date) As String

        ' Month and day are padded to two digits and the year to four. Hour gives 0 to 23, so the
        ' time is 24-hour: month 3, day 5 and hour 14 give "03/05/" then the year and " 14:".
        ' Separators are fixed whatever the locale.
        DateFormatToUS = _
        Format(DateAndTime.Month(dDate), "00") & "/" & _
        Format(DateAndTime.Day(dDate), "00") & "/" & _
        Format(DateAndTime.Year(dDate), "0000") & " " & _
        Format(DateAndTime.Hour(dDate), "00") & ":" & _
        Format(DateAndTime.Minute(dDate), "00") & ":" & _
        Format(DateAndTime.Second(dDate), "00")

    End Function

    ''' <summary>
    ''' Holds per-import parsing options: header handling, time zone, number and field delimiters
    ''' and the date format. The numbering in the field comments is not the field order.
    ''' </summary>
    Public Structure FileImportAdvancedSettings

        ' 1. define header lines to skip
        Public sFileHeader As String
        ' 2. Enter default timezone
        Public nTimeZoneID As ObroVia.enuNSTimeZone
        ' 3. customize decimal delimiter
        Public sDecimalDelimiter As String
        ' 4. customize grouping symbol
        Public sGroupingSym As String
        ' 8. skip barline dependencies for entire database Open/close
        Public bBarTimeAtOpen As Boolean
        ' 5. define field separator
        Public sSeparator As String
        ' 9. Enter the Date format
        Public sDateFormat As String
        ' 10. Auto detect Date format
        Public bAutoDetectDate As Boolean

    End Structure

    ''' <summary>
    ''' Describes one import: the symbol's identity and periodicity, where the source files are, how
    ''' they are matched and combined, and a date window.
    ''' </summary>
    Public Structure FileImportSettings

        ' Identification

        Public sSymbol As String
        Public sCountry As String
        Public sExchange As String
        Public nSymType As ObroVia.enuSymbolType
        Public nPeriod As ObroVia.enuPeriodicity
        Public nCompression As Short
        Public nTimeZoneID As ObroVia.enuNSTimeZone

        ' Advanced Loading options

        ' 1. one or several symbols stored in a single file
        Public bSingleFile As Boolean

        ' 2. source file name
        Public sFileFullName As String

        ' 3. source directory
        Public sDirectoryName As String

        ' 4. OR   OR   combine files
        Public bCombineFiles As Boolean

        ' 5. partial file, this means that OT will look for names containing the symbol name
        '    if the symbol is specified in the first column, set this to false
        Public bPartialFile As Boolean

        ' 6. From date to date
        Public dFromDate As Date
        ''' <summary>
        ''' Together with dFromDate this bounds the dates to load. Both default to Date's minimum
        ''' value when not set.
        ''' </summary>
        Public dToDate As Date

    End Structure

End Module
