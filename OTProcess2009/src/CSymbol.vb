Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Runtime.InteropServices

''' <summary>
''' A symbol of the program's symbol list (Database\Symbols.otd, table Symbols: one record a symbol,
''' its fields cached as the record holds them) and its bars, kept in its data file: a text file of
''' one bar a line, "date,open,high,low,close,volume,open interest", under the symbol folder.
''' </summary>
<ComClass(CSymbolClassID, CSymbolInterfaceID)> _
Public Class CSymbol
    Implements INSSymbol

    Public Const SYMBOLSDATABASE As String = "\Database\Symbols.otd"
    Private Const CREATE_TABLE As String = "CREATE TABLE Symbols (Symbol TEXT(20), Name TEXT(80), Country TEXT(10), Exchange TEXT(20), SymType SHORT, " & _
        "[Group] TEXT(40), Sector TEXT(40), SubGroup TEXT(40), [Index] TEXT(20), Commodity TEXT(20), PathName TEXT(255), TickSize DOUBLE, TypicalPrice SINGLE, Margin DOUBLE, PriceFactor DOUBLE, Updated DATETIME, " & _
        "Start DATETIME, [End] DATETIME, [Open] SINGLE, High SINGLE, Low SINGLE, [Close] SINGLE, Volume SINGLE)"
    Private Const SELECT_SYMBOL As String = "PARAMETERS [p0] Text, [p1] Short; SELECT * FROM Symbols WHERE Symbol = [p0] AND ([p1] = -1 OR SymType = [p1])"

    Private msSymbol As String = ""
    Private msCountry As String = ""
    Private msExchange As String = ""
    Private mnSymType As enuSymbolType = enuSymbolType.enuSymbolTypeInvalid
    ' The record's fields by name; empty when the symbol is not in the list.
    Private mcolFields As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private msFieldNames As String = ""

    ''' <summary>
    ''' Where the symbol was loaded from, for CSymbolMgr.SymbolStackTrace.
    ''' </summary>
    Friend moStackTrace As StackTrace

    ''' <summary>
    ''' The symbol list, opened (and made on first use) when a symbol first needs it.
    ''' </summary>
    Friend Shared Function SymbolList() As DAO.Database
        If goGlobals.gdbSymbols Is Nothing Then goGlobals.gdbSymbols = OpenDatabaseEx(AppPath() & SYMBOLSDATABASE, CREATE_TABLE)
        Return goGlobals.gdbSymbols
    End Function

#Region " Record "
    Public Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements INSSymbol.Initialize
        Dim sOTError As String = String.Empty
        Try
            msCountry = sCountry
            msExchange = sExchange
            mnSymType = nSymbolType
            Symbol = sSymbol
            moStackTrace = New StackTrace(True)
            goSymbolMgr.AddSymbolObjectReference(Me)

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Setting the symbol reads its record (of the symbol type set before; stNONE, any type).
    ''' </summary>
    Public Property Symbol() As String
        Get
            Return msSymbol
        End Get
        Set(ByVal sValue As String)
            msSymbol = sValue
            LoadRecord()
        End Set
    End Property

    Public Property SymType() As enuSymbolType
        Get
            Return mnSymType
        End Get
        Set(ByVal nValue As enuSymbolType)
            mnSymType = nValue
        End Set
    End Property

    ''' <summary>
    ''' True when the symbol list holds the symbol.
    ''' </summary>
    Public ReadOnly Property Found() As Boolean
        Get
            Return mcolFields.Count > 0
        End Get
    End Property

    Private Sub LoadRecord()
        Dim rs As DAO.Recordset = NewQuery(SymbolList(), SELECT_SYMBOL, msSymbol, mnSymType).OpenRecordset()

        mcolFields.Clear()
        msFieldNames = goSymbolMgr.RecordsetFields(rs, mnSymType)
        If Not rs.EOF Then
            For Each oField As DAO.Field In rs.Fields
                mcolFields(oField.Name) = oField.Value
            Next
            If mnSymType = enuSymbolType.stNONE Then mnSymType = CType(GetLong("SymType"), enuSymbolType)
            If msExchange = "" Then msExchange = GetString("Exchange")
            If msCountry = "" Then msCountry = GetString("Country")
        End If
        rs.Close()
    End Sub

    ''' <summary>
    ''' Adds the symbol to the symbol list when it isn't there yet.
    ''' </summary>
    Public Sub AddToList(ByVal sName As String)
        If Found Then Exit Sub
        NewQuery(SymbolList(), "PARAMETERS [p0] Text, [p1] Text, [p2] Text, [p3] Text, [p4] Short; INSERT INTO Symbols (Symbol, Name, Country, Exchange, SymType) VALUES ([p0], [p1], [p2], [p3], [p4])", _
                 msSymbol, sName, msCountry, msExchange, mnSymType).Execute()
        LoadRecord()
    End Sub

    ''' <summary>
    ''' Empties the object so it can be filled with another symbol.
    ''' </summary>
    Public Sub Reset()
        msSymbol = ""
        msCountry = ""
        msExchange = ""
        mnSymType = enuSymbolType.enuSymbolTypeInvalid
        mcolFields.Clear()
    End Sub

    Public Sub Dispose() Implements INSSymbol.Dispose
        goSymbolMgr.RemoveSymbolObjectReference(Me)
    End Sub

    ''' <summary>
    ''' Two objects of the same symbol, country, exchange and type are the same symbol.
    ''' </summary>
    Public Overrides Function Equals(ByVal oOther As Object) As Boolean
        Dim oSymbol As CSymbol = TryCast(oOther, CSymbol)
        If oSymbol Is Nothing Then Return False
        Return String.Equals(Key, oSymbol.Key, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Key.ToUpperInvariant().GetHashCode()
    End Function

    Private ReadOnly Property Key() As String
        Get
            Return msSymbol & "|" & msCountry & "|" & msExchange & "|" & CInt(mnSymType)
        End Get
    End Property

    Public Sub BeginUpdate() Implements INSSymbol.BeginUpdate
        ' Each field set is written at once: there is nothing to hold back.
    End Sub

    Public Sub EndUpdate() Implements INSSymbol.EndUpdate
    End Sub

    ' The focus lists are the data server's; a symbol holds none of its own.
    Public Sub ReleaseFocusList()
    End Sub

    Public Sub AcquireFocusList()
    End Sub
#End Region

#Region " Fields "
    ''' <summary>
    ''' The field's value, or Nothing when the record lacks the field or holds no value in it.
    ''' </summary>
    Public Function GetField(ByVal sField As String) As Object
        Dim vValue As Object = Nothing
        If mcolFields.TryGetValue(sField, vValue) AndAlso Not IsDBNull(vValue) Then Return vValue
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the field to the symbol's record. A field the table lacks is an error.
    ''' </summary>
    Public Sub SetField(ByVal sField As String, ByVal vValue As Object)
        If InStr(msFieldNames, "|" & UCase(sField) & "|") = 0 Then Err.Raise(vbObjectError + 1, "CSymbol.SetField", TL("The symbol list has no field %1.", sField))
        NewQuery(SymbolList(), "PARAMETERS [p0] Value, [p1] Text, [p2] Short; UPDATE Symbols SET [" & sField & "] = [p0] WHERE Symbol = [p1] AND SymType = [p2]", _
                 vValue, msSymbol, mnSymType).Execute()
        mcolFields(sField) = vValue
    End Sub

    Public Function GetFieldDate(ByVal sField As String) As Date
        Dim vValue As Object = GetField(sField)
        Return If(vValue Is Nothing, DATE_INVALID, CDate(vValue))
    End Function

    Public Function GetFieldSingle(ByVal sField As String) As Single
        Return CSng(Val(GetField(sField)))
    End Function

    Public Function FieldExists(ByVal sField As String, ByVal nType As enuFieldType) As Boolean Implements INSSymbol.FieldExists
        Return mcolFields.ContainsKey(sField)
    End Function

    Public Function GetString(ByVal sField As String) As String Implements INSSymbol.GetString
        Return CStr(If(GetField(sField), ""))
    End Function

    Public Sub SetString(ByVal sField As String, ByVal sValue As String) Implements INSSymbol.SetString
        SetField(sField, sValue)
    End Sub

    Public Function GetLong(ByVal sField As String) As Integer Implements INSSymbol.GetLong
        Return CInt(Val(GetField(sField)))
    End Function

    Public Sub SetLong(ByVal sField As String, ByVal lValue As Integer) Implements INSSymbol.SetLong
        SetField(sField, lValue)
    End Sub

    Public Function GetDouble(ByVal sField As String) As Double Implements INSSymbol.GetDouble
        Return Val(GetField(sField))
    End Function

    Public Sub SetDouble(ByVal sField As String, ByVal dValue As Double) Implements INSSymbol.SetDouble
        SetField(sField, dValue)
    End Sub

    Public Function GetDate(ByVal sField As String, ByVal bConfirm As Boolean) As Date Implements INSSymbol.GetDate
        Return GetFieldDate(sField)
    End Function

    Public Sub SetDate(ByVal sField As String, ByVal bConfirm As Boolean, ByVal dValue As Date) Implements INSSymbol.SetDate
        SetField(sField, dValue)
    End Sub

    Public Function GetBoolean(ByVal sField As String) As Boolean Implements INSSymbol.GetBoolean
        Return CBool(If(GetField(sField), False))
    End Function

    Public Sub SetBoolean(ByVal sField As String, ByVal bValue As Boolean) Implements INSSymbol.SetBoolean
        SetField(sField, bValue)
    End Sub
#End Region

#Region " INSSymbol "
    ''' <summary>
    ''' The symbol, also when the symbol list lacks it (Found tells; its fields are then empty).
    ''' </summary>
    Public Function GetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As INSSymbol Implements INSSymbol.GetSymbol
        Dim oSymbol As New CSymbol
        oSymbol.Initialize(sSymbol, sCountry, sExchange, nSymbolType)
        Return oSymbol
    End Function

    ''' <summary>
    ''' The symbol, added to the symbol list first when bAdd is set; tDPSymbol gets its record.
    ''' </summary>
    Public Function GetConfirmSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                     ByRef tDPSymbol As tSymbol, ByVal bAdd As Boolean) As INSSymbol Implements INSSymbol.GetConfirmSymbol
        Dim oSymbol As New CSymbol
        oSymbol.Initialize(sSymbol, sCountry, sExchange, nSymbolType)
        If bAdd Then oSymbol.AddToList(sSymbol)
        If Not oSymbol.Found Then
            oSymbol.Dispose()
            Return Nothing
        End If
        tDPSymbol.sSymbol = oSymbol.Symbol
        tDPSymbol.sCountry = oSymbol.Country
        tDPSymbol.sExchange = oSymbol.Exchange
        tDPSymbol.nSymbolType = oSymbol.SymType
        tDPSymbol.sName = oSymbol.GetString("Name")
        tDPSymbol.sGroup = oSymbol.GetString("Group")
        Return oSymbol
    End Function

    Public Function SymbolExistsInFL(ByVal sSymbol As String, ByVal bAdd As Boolean) As Boolean Implements INSSymbol.SymbolExistsInFL
        ' The focus lists are the data server's (see ReleaseFocusList).
        Return False
    End Function

    Private ReadOnly Property INSSymbol_Symbol() As String Implements INSSymbol.Symbol
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String Implements INSSymbol.Country
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String Implements INSSymbol.Exchange
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property MainExchange() As String Implements INSSymbol.MainExchange
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property BrokerRoute() As String Implements INSSymbol.BrokerRoute
        Get
            Return GetString("BrokerRoute")
        End Get
    End Property

    Public ReadOnly Property SymbolType() As enuSymbolType Implements INSSymbol.SymbolType
        Get
            Return mnSymType
        End Get
    End Property

    Public ReadOnly Property TickSize() As Double Implements INSSymbol.TickSize
        Get
            Return GetDouble("TickSize")
        End Get
    End Property

    Public ReadOnly Property Commodity() As String Implements INSSymbol.Commodity
        Get
            Return GetString("Commodity")
        End Get
    End Property

    Public ReadOnly Property PriceFactor() As Double Implements INSSymbol.PriceFactor
        Get
            Dim dFactor As Double = GetDouble("PriceFactor")
            Return If(dFactor = 0, 1, dFactor)
        End Get
    End Property

    Public ReadOnly Property Margin() As Double Implements INSSymbol.Margin
        Get
            Return GetDouble("Margin")
        End Get
    End Property

    Public ReadOnly Property TypicalPrice() As Single Implements INSSymbol.TypicalPrice
        Get
            Return GetFieldSingle("TypicalPrice")
        End Get
    End Property

    Public ReadOnly Property FirstNoticeDate() As Date Implements INSSymbol.FirstNoticeDate
        Get
            Return GetFieldDate("FirstNoticeDate")
        End Get
    End Property

    Public ReadOnly Property Pip() As Double Implements INSSymbol.Pip
        Get
            Return GetDouble("Pip")
        End Get
    End Property

    Public ReadOnly Property Spread() As Double Implements INSSymbol.Spread
        Get
            Return GetDouble("Spread")
        End Get
    End Property

    Public ReadOnly Property Leverage() As Double Implements INSSymbol.Leverage
        Get
            Return GetDouble("Leverage")
        End Get
    End Property

    Public ReadOnly Property GlobalCurrencyIndicator() As enuGlobalCurrencyIndicator Implements INSSymbol.GlobalCurrencyIndicator
        Get
            Return CType(GetLong("GlobalCurrencyIndicator"), enuGlobalCurrencyIndicator)
        End Get
    End Property

    Public ReadOnly Property CurrencyRate() As Double Implements INSSymbol.CurrencyRate
        Get
            Dim dRate As Double = GetDouble("CurrencyRate")
            Return If(dRate = 0, 1, dRate)
        End Get
    End Property
#End Region

#Region " Data "
    ''' <summary>
    ''' The symbol's data file: its record's PathName, else Symbol.csv in the symbol folder.
    ''' </summary>
    Public ReadOnly Property PathName() As String
        Get
            Dim sPath As String = GetString("PathName")
            If sPath <> "" Then Return sPath
            Return If(String.IsNullOrEmpty(goGlobals.SymbolDir), AppPath() & "\Data", goGlobals.SymbolDir) & "\" & msSymbol & ".csv"
        End Get
    End Property

    ''' <summary>
    ''' Reads the bars of the data file (in date order) into the arrays and returns their number;
    ''' 0 when the symbol has no data file yet. The price series made from them compresses them to
    ''' its own periodicity and compression.
    ''' </summary>
    Public Function LoadData(ByRef adDate() As Date, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, _
                             ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afOpenInt() As Single) As Integer
        Dim sFile As String = PathName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim asLines() As String
        Dim nNumRec As Integer

        If Not IO.File.Exists(sFile) Then Return 0
        asLines = IO.File.ReadAllLines(sFile)
        ReDim adDate(asLines.Length - 1), afOpen(asLines.Length - 1), afHigh(asLines.Length - 1), afLow(asLines.Length - 1)
        ReDim afClose(asLines.Length - 1), afVolume(asLines.Length - 1), afOpenInt(asLines.Length - 1)
        For Each sLine As String In asLines
            Dim asValues() As String = sLine.Split(","c)
            If asValues.Length >= 7 Then
                adDate(nNumRec) = Date.Parse(asValues(0), CultureInfo.InvariantCulture)
                afOpen(nNumRec) = Single.Parse(asValues(1), CultureInfo.InvariantCulture)
                afHigh(nNumRec) = Single.Parse(asValues(2), CultureInfo.InvariantCulture)
                afLow(nNumRec) = Single.Parse(asValues(3), CultureInfo.InvariantCulture)
                afClose(nNumRec) = Single.Parse(asValues(4), CultureInfo.InvariantCulture)
                afVolume(nNumRec) = Single.Parse(asValues(5), CultureInfo.InvariantCulture)
                afOpenInt(nNumRec) = Single.Parse(asValues(6), CultureInfo.InvariantCulture)
                nNumRec += 1
            End If
        Next
        Return nNumRec
    End Function

    ''' <summary>
    ''' The date of the data file's last bar; DATE_INVALID when it has none.
    ''' </summary>
    Public Function LastBarDate() As Date
        Dim adDate() As Date = Nothing, afValues() As Single = Nothing
        Dim nNumRec As Integer = LoadData(adDate, afValues, afValues, afValues, afValues, afValues, afValues)
        Return If(nNumRec > 0, adDate(nNumRec - 1), DATE_INVALID)
    End Function

    ''' <summary>
    ''' Adds the bars after the file's last one to the data file and records, in the symbol's record,
    ''' its first and last dates, the last bar and when it was updated.
    ''' </summary>
    Public Sub SaveData(ByVal nNumRec As Integer, ByVal adDate() As Date, ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
                        ByVal afClose() As Single, ByVal afVolume() As Single, ByVal afOpenInt() As Single)
        Dim sFile As String = PathName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim dEnd As Date = LastBarDate()
        Dim oLines As New Text.StringBuilder
        Dim nLast As Integer = -1

        For nRec As Integer = 0 To nNumRec - 1
            If adDate(nRec) > dEnd Then
                oLines.AppendLine(String.Join(",", adDate(nRec).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), _
                    afOpen(nRec).ToString(CultureInfo.InvariantCulture), afHigh(nRec).ToString(CultureInfo.InvariantCulture), _
                    afLow(nRec).ToString(CultureInfo.InvariantCulture), afClose(nRec).ToString(CultureInfo.InvariantCulture), _
                    afVolume(nRec).ToString(CultureInfo.InvariantCulture), afOpenInt(nRec).ToString(CultureInfo.InvariantCulture)))
                nLast = nRec
            End If
        Next
        If nLast < 0 Then Exit Sub

        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFile))
        If dEnd = DATE_INVALID Then SetField("Start", adDate(0))
        IO.File.AppendAllText(sFile, oLines.ToString())
        SetField("End", adDate(nLast))
        SetField("Open", afOpen(nLast))
        SetField("High", afHigh(nLast))
        SetField("Low", afLow(nLast))
        SetField("Close", afClose(nLast))
        SetField("Volume", afVolume(nLast))
        SetField("Updated", goGlobals.OT_Now)
    End Sub
#End Region

End Class
