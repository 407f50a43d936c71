Option Strict Off
Option Explicit On

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>
''' A connection to the database named by "Data Source=" in an OLE DB connection string, with the
''' schema checks the strategy tables need. The Jet provider can't be had here: the file is a
''' SQLite file, opened and spoken to through DAO.JetSQL.
''' </summary>
Public Class CADOConnection
    Implements IDisposable

    Private ReadOnly moConn As SqliteConnection

    Public Sub New(ByVal sConnectionString As String)
        moConn = DAO.JetSQL.OpenConnection(Regex.Match(sConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim(""""c), False)
    End Sub

    Public ReadOnly Property Connection() As DbConnection
        Get
            Return moConn
        End Get
    End Property

    Public Function TableExists(ByVal sTable As String) As Boolean
        Dim colValues As New Dictionary(Of String, Object) From {{"name", sTable}}
        Using oCmd As SqliteCommand = DAO.JetSQL.CreateCommand(moConn, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @name COLLATE NOCASE", colValues)
            Return CLng(oCmd.ExecuteScalar()) > 0
        End Using
    End Function

    Public Function GetDataReaderEx(ByVal sSQL As String) As DbDataReader
        Return DAO.JetSQL.CreateCommand(moConn, sSQL).ExecuteReader()
    End Function

    Public Function GetDataReader(ByVal sSQL As String) As DbDataReader
        Return GetDataReaderEx(sSQL)
    End Function

    ''' <summary>
    ''' Runs an action statement; returns the number of rows it changed.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal sSQL As String) As Integer
        Using oCmd As SqliteCommand = DAO.JetSQL.CreateCommand(moConn, sSQL)
            Return oCmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' True when sField of sTable has the type nType, the size nSize (unless 0), is required
    ''' (NOT NULL or key) exactly when bRequired is, and has the default vDefault (unless Nothing).
    ''' SQLite has no zero-length rule, so bAllowZeroLength is not checked.
    ''' </summary>
    Public Function FieldTypeCheck(ByVal sTable As String, ByVal sField As String, ByVal nType As OleDbType, ByVal nSize As Integer, ByVal bRequired As Boolean, ByVal bAllowZeroLength As Boolean, ByVal vDefault As Object) As Boolean
        For Each oColumn As Dictionary(Of String, Object) In TableInfo(sTable)
            If Not String.Equals(CStr(oColumn("name")), sField, StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim oType As Match = Regex.Match(CStr(oColumn("type")), "^\s*(\w+)\s*(?:\(\s*(\d+)\s*\))?")
            Select Case oType.Groups(1).Value.ToUpperInvariant()
                Case "TEXT", "VARCHAR", "CHAR", "NVARCHAR", "NCHAR"
                    If nType <> OleDbType.WChar Then Return False
                Case "IMAGE", "BLOB", "BINARY", "VARBINARY", "LONGBINARY", "OLEOBJECT"
                    If nType <> OleDbType.Binary Then Return False
                Case Else
                    Return False
            End Select
            If nSize > 0 AndAlso oType.Groups(2).Value <> CStr(nSize) Then Return False
            If bRequired <> (CLng(oColumn("notnull")) <> 0 OrElse CLng(oColumn("pk")) <> 0) Then Return False
            Return vDefault Is Nothing OrElse CStr(oColumn("dflt_value")).Trim("'"c) = CStr(vDefault)
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when the primary key of sTable is sField alone.
    ''' </summary>
    Public Function PrimaryKeyCheck(ByVal sTable As String, ByVal sField As String) As Boolean
        Dim colKey = TableInfo(sTable).Where(Function(oColumn) CLng(oColumn("pk")) <> 0).ToList()
        Return colKey.Count = 1 AndAlso String.Equals(CStr(colKey(0)("name")), sField, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function NumFieldCheck(ByVal sTable As String, ByVal nNumFields As Integer) As Boolean
        Return TableInfo(sTable).Count = nNumFields
    End Function

    ''' <summary>
    ''' One entry per column of sTable: name, type, notnull, dflt_value, pk.
    ''' </summary>
    Private Function TableInfo(ByVal sTable As String) As List(Of Dictionary(Of String, Object))
        Dim colColumns As New List(Of Dictionary(Of String, Object))
        Using oCmd As SqliteCommand = DAO.JetSQL.CreateCommand(moConn, "PRAGMA table_info([" & sTable.Replace("]", "") & "])")
            Using oReader As SqliteDataReader = oCmd.ExecuteReader()
                While oReader.Read()
                    Dim oColumn As New Dictionary(Of String, Object)
                    For i As Integer = 0 To oReader.FieldCount - 1
                        oColumn(oReader.GetName(i)) = oReader.GetValue(i)
                    Next
                    colColumns.Add(oColumn)
                End While
            End Using
        End Using
        Return colColumns
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        moConn.Close()
    End Sub

End Class
