Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

' Stand-in for the Access/Jet database engine, which can't be had here: an Access database file
' (*.mdb, *.otd, ...) is a SQLite file of the same name. This is the one place where the Jet SQL
' the program sends is turned into SQLite's. The ADODB/ADOX stand-ins and BradaTia.CADOConnection
' open their files here too.

''' <summary>
''' Opens the SQLite file behind a database path and translates Jet SQL.
''' </summary>
Public Module JetSQL

    ' Jet compares text without regard to case: the text columns of a new table get SQLite's NOCASE.
    Private ReadOnly moTextColumns As New Regex("(?<!\[)\b(TEXT|CHAR|VARCHAR|MEMO|LONGTEXT)\b(\s*\(\s*\d+\s*\))?", RegexOptions.IgnoreCase)
    Private ReadOnly moParameters As New Regex("^\s*PARAMETERS\s+([^;]*);", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    ' Jet's #date# literals, and US dates written as text ('03/05/2009 14:07:09'), which Jet turns
    ' into dates: SQLite gets them as 'yyyy-MM-dd HH:mm:ss'.
    Private ReadOnly moDates As New Regex("#(\d{1,2}/\d{1,2}/\d{4}(?: \d{1,2}:\d{2}(?::\d{2})?)?)#|'(\d{2}/\d{2}/\d{4} \d{2}:\d{2}:\d{2})'")

    ''' <summary>
    ''' Opens the file; a missing file is created only when bCreate is True (else FileNotFoundException).
    ''' The program's paths use backslashes, which the native SQLite library does not map.
    ''' </summary>
    Public Function OpenConnection(ByVal sPath As String, ByVal bCreate As Boolean) As SqliteConnection
        Dim sFile As String = sPath.Replace("\"c, Path.DirectorySeparatorChar)
        If Not bCreate AndAlso Not File.Exists(sFile) Then Throw New FileNotFoundException("Could not find file '" & sPath & "'.", sPath)
        Dim oConn As New SqliteConnection("Data Source=" & sFile & ";Version=3")
        oConn.Open()
        Return oConn
    End Function

    ''' <summary>
    ''' Jet's "PARAMETERS [p] Type, ...;" clause is dropped and each [p] in the statement becomes @p;
    ''' dates become SQLite's text dates; a new table's text columns compare without regard to case.
    ''' asParams gets the declared names in order.
    ''' </summary>
    Public Function Translate(ByVal sSQL As String, Optional ByRef asParams As List(Of String) = Nothing) As String
        asParams = New List(Of String)
        If sSQL.TrimStart().StartsWith("CREATE TABLE", StringComparison.OrdinalIgnoreCase) Then sSQL = moTextColumns.Replace(sSQL, "$0 COLLATE NOCASE")
        sSQL = moDates.Replace(sSQL, Function(oDate As Match) "'" & Date.Parse(oDate.Groups(1).Value & oDate.Groups(2).Value, CultureInfo.GetCultureInfo("en-US")).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'")
        Dim oMatch As Match = moParameters.Match(sSQL)
        If Not oMatch.Success Then Return sSQL
        sSQL = sSQL.Substring(oMatch.Length)
        For Each sDecl As String In oMatch.Groups(1).Value.Split(","c)
            Dim sName As String = Regex.Match(sDecl, "^\s*\[?([^\]\s]+)").Groups(1).Value
            asParams.Add(sName)
            sSQL = Regex.Replace(sSQL, "\[" & Regex.Escape(sName) & "\]", "@" & sName, RegexOptions.IgnoreCase)
        Next
        Return sSQL
    End Function

    ''' <summary>
    ''' The item at an index, or the first one of that name (without regard to case), as a DAO or ADOX
    ''' collection finds it; an unknown name is an ArgumentException.
    ''' </summary>
    Public Function FindItem(Of T)(ByVal colItems As List(Of T), ByVal vIndex As Object, ByVal fnName As Func(Of T, String)) As T
        If Not TypeOf vIndex Is String Then Return colItems(CInt(vIndex))
        For Each oItem As T In colItems
            If String.Equals(fnName(oItem), CStr(vIndex), StringComparison.OrdinalIgnoreCase) Then Return oItem
        Next
        Throw New ArgumentException("Item not found in this collection: " & CStr(vIndex))
    End Function

    ''' <summary>
    ''' A command over oConn for the translated sSQL, with the named values bound.
    ''' </summary>
    Public Function CreateCommand(ByVal oConn As SqliteConnection, ByVal sSQL As String, Optional ByVal colValues As IDictionary(Of String, Object) = Nothing) As SqliteCommand
        Dim oCmd As SqliteCommand = oConn.CreateCommand()
        oCmd.CommandText = Translate(sSQL)
        If colValues IsNot Nothing Then
            For Each oPair As KeyValuePair(Of String, Object) In colValues
                Dim vValue As Object = oPair.Value
                If TypeOf vValue Is [Enum] Then vValue = Convert.ToInt64(vValue)
                If vValue Is Nothing Then vValue = DBNull.Value
                oCmd.Parameters.AddWithValue("@" & oPair.Key, vValue)
            Next
        End If
        Return oCmd
    End Function

End Module
