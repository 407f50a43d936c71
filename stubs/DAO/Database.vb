Option Strict Off
Option Explicit On

Imports Mono.Data.Sqlite

' Stand-in for the DAO (Data Access Objects) library of the Access/Jet database engine,
' which can't be had here. It keeps its data in SQLite files (see JetSQL).

''' <summary>
''' The database engine: opens and creates database files.
''' </summary>
Public Class DBEngine

    ''' <summary>
    ''' bExclusive and bReadOnly are accepted as DAO takes them; SQLite locks per write.
    ''' </summary>
    Public Function OpenDatabase(ByVal sName As String, Optional ByVal bExclusive As Object = False, Optional ByVal bReadOnly As Object = False, Optional ByVal sConnect As Object = "") As Database
        Return New Database(sName, JetSQL.OpenConnection(sName, False))
    End Function

    ''' <summary>
    ''' Creates a new, empty database file; an existing file is an error, as in DAO.
    ''' </summary>
    Public Function CreateDatabase(ByVal sName As String, ByVal sLocale As String, Optional ByVal nOptions As Object = Nothing) As Database
        If IO.File.Exists(sName.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Throw New InvalidOperationException("Database already exists: " & sName)
        Return New Database(sName, JetSQL.OpenConnection(sName, True))
    End Function

    ''' <summary>
    ''' Writes a new database sDstName with the tables, rows and indexes of sSrcName, as Jet's compact
    ''' and repair does: a table whose rows can't be read is written empty. sDstName must not exist.
    ''' </summary>
    Public Sub CompactDatabase(ByVal sSrcName As String, ByVal sDstName As String, Optional ByVal sDstLocale As Object = Nothing, Optional ByVal nOptions As Object = Nothing)
        Dim colSchema As New List(Of String())

        If IO.File.Exists(sDstName.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Throw New InvalidOperationException("Database already exists: " & sDstName)
        Using oSrc As SqliteConnection = JetSQL.OpenConnection(sSrcName, False), oDst As SqliteConnection = JetSQL.OpenConnection(sDstName, True)
            ' Tables first, then their indexes.
            Using oCmd As New SqliteCommand("SELECT type, name, sql FROM sqlite_master WHERE sql IS NOT NULL AND name NOT LIKE 'sqlite_%' ORDER BY type = 'index'", oSrc)
                Using oReader As SqliteDataReader = oCmd.ExecuteReader()
                    While oReader.Read()
                        colSchema.Add(New String() {oReader.GetString(0), oReader.GetString(1), oReader.GetString(2)})
                    End While
                End Using
            End Using
            For Each asItem As String() In colSchema
                Using oCmd As New SqliteCommand(asItem(2), oDst)
                    oCmd.ExecuteNonQuery()
                End Using
                If asItem(0) = "table" Then CopyRows(oSrc, oDst, asItem(1))
            Next
        End Using
    End Sub

    Private Shared Sub CopyRows(ByVal oSrc As SqliteConnection, ByVal oDst As SqliteConnection, ByVal sTable As String)
        Using oTrans As SqliteTransaction = oDst.BeginTransaction()
            Try
                Using oRead As New SqliteCommand("SELECT * FROM [" & sTable & "]", oSrc), oReader As SqliteDataReader = oRead.ExecuteReader()
                    Dim asNames(oReader.FieldCount - 1) As String
                    For nField As Integer = 0 To oReader.FieldCount - 1
                        asNames(nField) = "@p" & nField
                    Next
                    Using oWrite As New SqliteCommand("INSERT INTO [" & sTable & "] VALUES (" & String.Join(", ", asNames) & ")", oDst, oTrans)
                        While oReader.Read()
                            oWrite.Parameters.Clear()
                            For nField As Integer = 0 To oReader.FieldCount - 1
                                oWrite.Parameters.AddWithValue(asNames(nField), oReader.GetValue(nField))
                            Next
                            oWrite.ExecuteNonQuery()
                        End While
                    End Using
                End Using
                oTrans.Commit()
            Catch ex As SqliteException
                oTrans.Rollback()
            End Try
        End Using
    End Sub

End Class

Public NotInheritable Class LanguageConstants
    Public Const dbLangGeneral As String = ";LANGID=0x0409;CP=1252;COUNTRY=0"
End Class

Public Enum RecordsetTypeEnum
    dbOpenForwardOnly = 8
End Enum

Public Enum RecordsetOptionEnum
    dbReadOnly = 4
    dbFailOnError = 128
End Enum

''' <summary>
''' An open database.
''' </summary>
Public Class Database

    Friend ReadOnly moConn As SqliteConnection
    Private ReadOnly msName As String

    Friend Sub New(ByVal sName As String, ByVal oConn As SqliteConnection)
        msName = sName
        moConn = oConn
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    ''' <summary>
    ''' Runs the SQL and returns its rows.
    ''' </summary>
    Public Function OpenRecordset(ByVal sSource As String, Optional ByVal nType As Object = Nothing, Optional ByVal nOptions As Object = Nothing, Optional ByVal nLockEdit As Object = Nothing) As Recordset
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moConn, sSource)
            Return New Recordset(sSource, oCmd)
        End Using
    End Function

    ''' <summary>
    ''' Runs an action query. Errors always raise (as with dbFailOnError).
    ''' </summary>
    Public Sub Execute(ByVal sQuery As String, Optional ByVal nOptions As Object = Nothing)
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moConn, sQuery)
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The saved queries of the database.
    ''' </summary>
    Public ReadOnly Property QueryDefs() As QueryDefs
        Get
            Return New QueryDefs(Me)
        End Get
    End Property

    ''' <summary>
    ''' A named query is saved in the database; with no name it only lives in the returned object.
    ''' </summary>
    Public Function CreateQueryDef(Optional ByVal sName As String = "", Optional ByVal sSQL As String = "") As QueryDef
        If sName.Length > 0 Then QueryDefs.Save(sName, sSQL)
        Return New QueryDef(Me, sName, sSQL)
    End Function

    Public ReadOnly Property TableDefs() As TableDefs
        Get
            Return New TableDefs(Me)
        End Get
    End Property

    Public Sub Close()
        moConn.Close()
    End Sub

End Class
