Option Strict Off
Option Explicit On

Imports Mono.Data.Sqlite

' Stand-in for DAO's QueryDefs, QueryDef, Parameters and TableDefs (see Database.vb). Saved
' queries are kept in the table MSysQueryDefs of the SQLite file.

Public Class QueryDefs

    Private Const TABLE As String = "MSysQueryDefs"
    Private ReadOnly moDB As Database
    Private ReadOnly moList As New List(Of QueryDef)

    Friend Sub New(ByVal oDB As Database)
        moDB = oDB
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(oDB.moConn, "CREATE TABLE IF NOT EXISTS " & TABLE & " (Name TEXT PRIMARY KEY COLLATE NOCASE, SQL TEXT)")
            oCmd.ExecuteNonQuery()
        End Using
        Dim oRS As Recordset = oDB.OpenRecordset("SELECT Name, SQL FROM " & TABLE & " ORDER BY rowid")
        Do While Not oRS.EOF
            moList.Add(New QueryDef(oDB, CStr(oRS.Fields(0).Value), CStr(oRS.Fields(1).Value)))
            oRS.MoveNext()
        Loop
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return moList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vIndex As Object) As QueryDef
        Get
            Return FindItem(moList, vIndex, Function(oQD) oQD.Name)
        End Get
    End Property

    Public Sub Delete(ByVal sName As String)
        Dim colValues As New Dictionary(Of String, Object) From {{"name", sName}}
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moDB.moConn, "DELETE FROM " & TABLE & " WHERE Name = @name", colValues)
            oCmd.ExecuteNonQuery()
        End Using
        moList.Remove(Item(sName))
    End Sub

    Friend Sub Save(ByVal sName As String, ByVal sSQL As String)
        Dim colValues As New Dictionary(Of String, Object) From {{"name", sName}, {"sql", sSQL}}
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moDB.moConn, "INSERT INTO " & TABLE & " (Name, SQL) VALUES (@name, @sql)", colValues)
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

End Class

Public Class QueryDef

    Private ReadOnly moDB As Database
    Private ReadOnly msName As String
    Private ReadOnly msSQL As String
    Private ReadOnly moParameters As New Parameters

    Friend Sub New(ByVal oDB As Database, ByVal sName As String, ByVal sSQL As String)
        moDB = oDB
        msName = sName
        msSQL = sSQL
        Dim asParams As List(Of String) = Nothing
        JetSQL.Translate(sSQL, asParams)
        For Each sParam As String In asParams
            moParameters.Add(sParam)
        Next
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    Public ReadOnly Property Parameters() As Parameters
        Get
            Return moParameters
        End Get
    End Property

    ''' <summary>
    ''' Runs the action query with the parameters' current values.
    ''' </summary>
    Public Sub Execute(Optional ByVal nOptions As Object = Nothing)
        ' nOptions is ignored: a failing statement always throws a SqliteException, where DAO's
        ' Execute without dbFailOnError skips the records it can't change and raises no error.
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moDB.moConn, msSQL, moParameters.Values)
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' nType and nOptions are ignored: the result is always a read-only copy of all the rows, read
    ''' at once, where DAO opens a query as an updatable dynaset unless told otherwise.
    ''' </summary>
    Public Function OpenRecordset(Optional ByVal nType As Object = Nothing, Optional ByVal nOptions As Object = Nothing) As Recordset
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moDB.moConn, msSQL, moParameters.Values)
            Return New Recordset(msName, oCmd)
        End Using
    End Function

End Class

''' <summary>
''' The declared parameters of a query, by name.
''' </summary>
Public Class Parameters

    Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub Add(ByVal sName As String)
        Values(sName) = Nothing
    End Sub

    Default Public ReadOnly Property Item(ByVal sName As String) As Parameter
        Get
            If Not Values.ContainsKey(sName) Then Throw New ArgumentException("Item not found in this collection: " & sName)
            Return New Parameter(Me, sName)
        End Get
    End Property

End Class

Public Class Parameter

    Private ReadOnly moOwner As Parameters
    Private ReadOnly msName As String

    Friend Sub New(ByVal oOwner As Parameters, ByVal sName As String)
        moOwner = oOwner
        msName = sName
    End Sub

    Public Property Value() As Object
        Get
            Return moOwner.Values(msName)
        End Get
        Set(ByVal vValue As Object)
            moOwner.Values(msName) = vValue
        End Set
    End Property

End Class

''' <summary>
''' The tables of a database, by name.
''' </summary>
Public Class TableDefs

    Private ReadOnly moDB As Database

    Friend Sub New(ByVal oDB As Database)
        moDB = oDB
    End Sub

    ''' <summary>
    ''' A missing table raises an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal sName As String) As TableDef
        Get
            Dim colValues As New Dictionary(Of String, Object) From {{"name", sName}}
            Using oCmd As SqliteCommand = JetSQL.CreateCommand(moDB.moConn, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @name COLLATE NOCASE", colValues)
                If CLng(oCmd.ExecuteScalar()) = 0 Then Throw New ArgumentException("Item not found in this collection: " & sName)
            End Using
            Return New TableDef(sName, moDB.OpenRecordset("SELECT * FROM [" & sName & "] LIMIT 0").Fields)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As TableDef
        Get
            Return Item(Names()(nIndex))
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return Names().Count
        End Get
    End Property

    Private Function Names() As List(Of String)
        Dim colNames As New List(Of String)
        Using oCmd As SqliteCommand = JetSQL.CreateCommand(moDB.moConn, "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' ORDER BY rowid")
            Using oReader As SqliteDataReader = oCmd.ExecuteReader()
                While oReader.Read()
                    colNames.Add(oReader.GetString(0))
                End While
            End Using
        End Using
        Return colNames
    End Function

End Class

Public Class TableDef

    Private ReadOnly msName As String
    Private ReadOnly moFields As Fields

    Friend Sub New(ByVal sName As String, ByVal oFields As Fields)
        msName = sName
        moFields = oFields
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    Public ReadOnly Property Fields() As Fields
        Get
            Return moFields
        End Get
    End Property

End Class
