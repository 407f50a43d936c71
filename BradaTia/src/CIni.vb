Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO

''' <summary>
''' Settings by section and key, kept in a table (usually "INI") of a database, or in memory
''' after SwitchToMemory. The database file and its table are created when they aren't there.
''' </summary>
Public Class CIni
    Implements IDisposable

    Private moDB As DAO.Database
    Private msTable As String
    ' The in-memory store, keyed by section and key joined by a NUL.
    Private ReadOnly mcolMemory As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Starts in memory.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal sDatabasePath As String, ByVal sTable As String)
        SwitchToDB(sDatabasePath, sTable)
    End Sub

    ''' <summary>
    ''' Reads and writes go to table sTable of the database sDatabasePath from now on.
    ''' </summary>
    Public Sub SwitchToDB(ByVal sDatabasePath As String, ByVal sTable As String)
        Dim oEngine As New DAO.DBEngine
        Dim sFile As String = sDatabasePath.Replace("\"c, Path.DirectorySeparatorChar)

        CloseDB()
        If File.Exists(sFile) Then
            moDB = oEngine.OpenDatabase(sDatabasePath)
        Else
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(sFile)))
            moDB = oEngine.CreateDatabase(sDatabasePath, DAO.LanguageConstants.dbLangGeneral)
        End If
        msTable = sTable
        Try
            Dim oTableDef As DAO.TableDef = moDB.TableDefs(sTable)
        Catch ex As ArgumentException
            ' Text values are kept in Value, byte arrays in Data.
            moDB.Execute("CREATE TABLE [" & sTable & "] ([Section] TEXT(255) NOT NULL, [Item] TEXT(255) NOT NULL, [Value] LONGTEXT, [Data] LONGBINARY, PRIMARY KEY ([Section], [Item]))", DAO.RecordsetOptionEnum.dbFailOnError)
        End Try
    End Sub

    ''' <summary>
    ''' Reads and writes go to this object's memory from now on; the database is closed.
    ''' </summary>
    Public Sub SwitchToMemory()
        CloseDB()
    End Sub

    ''' <summary>
    ''' The stored value converted to the kind of vDefault (text, Boolean, date, enum, colour, number),
    ''' or vDefault when nothing is stored.
    ''' </summary>
    Public Function LoadData(ByVal sSection As String, ByVal sKey As String, ByVal vDefault As Object) As Object
        Dim vValue As Object = Nothing

        If moDB Is Nothing Then
            If Not mcolMemory.TryGetValue(sSection & vbNullChar & sKey, vValue) Then Return vDefault
        Else
            Dim oRS As DAO.Recordset = Query("PARAMETERS [pSection] Text, [pItem] Text; SELECT [Value], [Data] FROM [" & msTable & "] WHERE [Section] = [pSection] AND [Item] = [pItem]", sSection, sKey).OpenRecordset()
            If oRS.EOF Then Return vDefault
            vValue = If(IsDBNull(oRS.Fields("Data").Value), oRS.Fields("Value").Value, oRS.Fields("Data").Value)
            oRS.Close()
        End If

        If IsDBNull(vValue) AndAlso vDefault IsNot Nothing Then Return vDefault
        If vDefault Is Nothing OrElse TypeOf vValue Is Byte() OrElse IsDBNull(vValue) Then Return vValue
        If TypeOf vDefault Is String Then Return CStr(vValue)
        If TypeOf vDefault Is Color Then Return Color.FromArgb(CInt(vValue))
        If TypeOf vDefault Is Boolean Then Return CBool(vValue)
        If TypeOf vDefault Is Date Then Return Date.Parse(CStr(vValue), CultureInfo.InvariantCulture)
        If TypeOf vDefault Is [Enum] Then Return [Enum].ToObject(vDefault.GetType(), CLng(Double.Parse(CStr(vValue), CultureInfo.InvariantCulture)))
        ' A number comes back whole, whatever the default's type: the caller's variable converts it.
        Return Double.Parse(CStr(vValue), CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Stores vValue: numbers and dates in a culture-independent form, byte arrays as they are.
    ''' </summary>
    Public Sub SaveData(ByVal sSection As String, ByVal sKey As String, ByVal vValue As Object)
        Dim vText As Object = DBNull.Value
        Dim vData As Object = DBNull.Value

        If TypeOf vValue Is Byte() Then
            vData = vValue
        ElseIf TypeOf vValue Is Date Then
            vText = CDate(vValue).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        ElseIf TypeOf vValue Is [Enum] Then
            vText = Convert.ToInt64(vValue).ToString(CultureInfo.InvariantCulture)
        ElseIf TypeOf vValue Is Color Then
            vText = CType(vValue, Color).ToArgb().ToString(CultureInfo.InvariantCulture)
        ElseIf TypeOf vValue Is Single OrElse TypeOf vValue Is Double Then
            vText = CDbl(vValue).ToString("R", CultureInfo.InvariantCulture)
        ElseIf vValue IsNot Nothing Then
            vText = Convert.ToString(vValue, CultureInfo.InvariantCulture)
        End If

        If moDB Is Nothing Then
            mcolMemory(sSection & vbNullChar & sKey) = If(TypeOf vValue Is Byte(), vData, vText)
        Else
            Query("PARAMETERS [pSection] Text, [pItem] Text; DELETE FROM [" & msTable & "] WHERE [Section] = [pSection] AND [Item] = [pItem]", sSection, sKey).Execute(DAO.RecordsetOptionEnum.dbFailOnError)
            Dim oQD As DAO.QueryDef = Query("PARAMETERS [pSection] Text, [pItem] Text, [pValue] LongText, [pData] LongBinary; INSERT INTO [" & msTable & "] ([Section], [Item], [Value], [Data]) VALUES ([pSection], [pItem], [pValue], [pData])", sSection, sKey)
            oQD.Parameters("pValue").Value = vText
            oQD.Parameters("pData").Value = vData
            oQD.Execute(DAO.RecordsetOptionEnum.dbFailOnError)
        End If
    End Sub

    ''' <summary>
    ''' True when some key of sSection is stored.
    ''' </summary>
    Public Function IsExistSection(ByVal sSection As String) As Boolean
        If moDB Is Nothing Then Return mcolMemory.Keys.Any(Function(sKey) sKey.StartsWith(sSection & vbNullChar, StringComparison.OrdinalIgnoreCase))
        Dim oRS As DAO.Recordset = Query("PARAMETERS [pSection] Text; SELECT [Item] FROM [" & msTable & "] WHERE [Section] = [pSection]", sSection).OpenRecordset()
        IsExistSection = Not oRS.EOF
        oRS.Close()
    End Function

    ''' <summary>
    ''' Puts the form where SaveFormPosition left it (under sKey, or the form's name), else at the
    ''' given location and size.
    ''' </summary>
    Public Sub RestoreFormPosition(ByVal frm As Form, ByVal ptDefaultLocation As Point, ByVal szDefaultSize As Size)
        RestoreFormPosition(frm, frm.Name, ptDefaultLocation, szDefaultSize)
    End Sub

    Public Sub RestoreFormPosition(ByVal frm As Form, ByVal sKey As String, ByVal ptDefaultLocation As Point, ByVal szDefaultSize As Size)
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = New Point(LoadData(sKey, "Left", ptDefaultLocation.X), LoadData(sKey, "Top", ptDefaultLocation.Y))
        frm.Size = New Size(LoadData(sKey, "Width", szDefaultSize.Width), LoadData(sKey, "Height", szDefaultSize.Height))
        If LoadData(sKey, "WindowState", FormWindowState.Normal) = FormWindowState.Maximized Then frm.WindowState = FormWindowState.Maximized
    End Sub

    ''' <summary>
    ''' Keeps the form's state and its normal bounds under sKey, or the form's name.
    ''' </summary>
    Public Sub SaveFormPosition(ByVal frm As Form)
        SaveFormPosition(frm, frm.Name)
    End Sub

    Public Sub SaveFormPosition(ByVal frm As Form, ByVal sKey As String)
        Dim oBounds As Rectangle = If(frm.WindowState = FormWindowState.Normal, frm.Bounds, frm.RestoreBounds)
        SaveData(sKey, "Left", oBounds.Left)
        SaveData(sKey, "Top", oBounds.Top)
        SaveData(sKey, "Width", oBounds.Width)
        SaveData(sKey, "Height", oBounds.Height)
        SaveData(sKey, "WindowState", If(frm.WindowState = FormWindowState.Maximized, FormWindowState.Maximized, FormWindowState.Normal))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseDB()
    End Sub

    ''' <summary>
    ''' A query over the table with its section (and key) parameters set.
    ''' </summary>
    Private Function Query(ByVal sSQL As String, ByVal sSection As String, Optional ByVal sKey As String = Nothing) As DAO.QueryDef
        Dim oQD As DAO.QueryDef = moDB.CreateQueryDef("", sSQL)
        oQD.Parameters("pSection").Value = sSection
        If sKey IsNot Nothing Then oQD.Parameters("pItem").Value = sKey
        Return oQD
    End Function

    Private Sub CloseDB()
        If moDB IsNot Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

End Class
