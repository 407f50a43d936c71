Option Strict Off
Option Explicit On

Imports System.Globalization
Imports Mono.Data.Sqlite

' Stand-in for ADOX (ADO Extensions for DDL), which can't be had here. It reads and changes the
' tables of the SQLite file behind an ADODB.Connection stand-in.

''' <summary>
''' The schema of the database of ActiveConnection.
''' </summary>
Public Class Catalog

    Public Property ActiveConnection() As ADODB.Connection

    Public ReadOnly Property Tables() As Tables
        Get
            Dim oTables As New Tables
            For Each sName As String In ReadNames("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' ORDER BY name", 0)
                oTables.moList.Add(New Table(Me, sName))
            Next
            Return oTables
        End Get
    End Property

    ''' <summary>
    ''' Column nColumn of every row the SQL returns.
    ''' </summary>
    Friend Function ReadNames(ByVal sSQL As String, ByVal nColumn As Integer) As List(Of String)
        Dim colNames As New List(Of String)
        Using oCmd As SqliteCommand = DAO.JetSQL.CreateCommand(ActiveConnection.SqliteConnection, sSQL)
            Using oReader As SqliteDataReader = oCmd.ExecuteReader()
                While oReader.Read()
                    colNames.Add(oReader.GetString(nColumn))
                End While
            End Using
        End Using
        Return colNames
    End Function

    Friend Sub Run(ByVal sSQL As String)
        Using oCmd As SqliteCommand = DAO.JetSQL.CreateCommand(ActiveConnection.SqliteConnection, sSQL)
            oCmd.ExecuteNonQuery()
        End Using
    End Sub

End Class

Public Class Tables

    Friend ReadOnly moList As New List(Of Table)

    Public ReadOnly Property Count() As Integer
        Get
            Return moList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vIndex As Object) As Table
        Get
            Return DAO.FindItem(moList, vIndex, Function(oTable) oTable.Name)
        End Get
    End Property

End Class

Public Class Table

    Private ReadOnly moCatalog As Catalog

    Friend Sub New(ByVal oCatalog As Catalog, ByVal sName As String)
        moCatalog = oCatalog
        Name = sName
    End Sub

    Public ReadOnly Property Name() As String

    Public ReadOnly Property Columns() As Columns
        Get
            Dim oColumns As New Columns(moCatalog, Name)
            For Each sName As String In moCatalog.ReadNames("PRAGMA table_info([" & Name & "])", 1)
                oColumns.moList.Add(New Column With {.Name = sName})
            Next
            Return oColumns
        End Get
    End Property

End Class

Public Class Columns

    Private ReadOnly moCatalog As Catalog
    Private ReadOnly msTable As String
    Friend ReadOnly moList As New List(Of Column)

    Friend Sub New(ByVal oCatalog As Catalog, ByVal sTable As String)
        moCatalog = oCatalog
        msTable = sTable
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return moList.Count
        End Get
    End Property

    ''' <summary>
    ''' This stub takes only an ordinal; ADOX's Columns also accepts a column name as the index.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As Column
        Get
            Return moList(nIndex)
        End Get
    End Property

    ''' <summary>
    ''' Adds the column to the table, with its Nullable and Default properties.
    ''' </summary>
    Public Sub Append(ByVal oColumn As Column)
        ' Only adDate and adBoolean get a matching SQLite type here and every other Type becomes
        ' TEXT, whereas ADOX passes each DataTypeEnum value to the provider.
        Dim sSQL As String = "ALTER TABLE [" & msTable & "] ADD COLUMN [" & oColumn.Name & "] " & If(oColumn.Type = DataTypeEnum.adDate, "DATETIME", If(oColumn.Type = DataTypeEnum.adBoolean, "BIT", "TEXT"))
        If oColumn.Properties.Has("Nullable") AndAlso Not CBool(oColumn.Properties("Nullable").Value) Then sSQL &= " NOT NULL"
        If oColumn.Properties.Has("Default") Then
            Dim vDefault As Object = oColumn.Properties("Default").Value
            If TypeOf vDefault Is Boolean Then
                sSQL &= " DEFAULT " & If(CBool(vDefault), "1", "0")
            ElseIf TypeOf vDefault Is String Then
                sSQL &= " DEFAULT '" & CStr(vDefault).Replace("'", "''") & "'"
            ElseIf vDefault IsNot Nothing Then
                sSQL &= " DEFAULT " & Convert.ToString(vDefault, CultureInfo.InvariantCulture)
            End If
        End If
        moCatalog.Run(sSQL)
        moList.Add(oColumn)
    End Sub

End Class

Public Class Column

    Public Property Name() As String
    Public Property Type() As DataTypeEnum
    Public Property ParentCatalog() As Catalog
    Public ReadOnly Property Properties() As New Properties

End Class

''' <summary>
''' A column's named properties (Nullable, Default, Description, ...).
''' </summary>
Public Class Properties

    Private ReadOnly moValues As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(ByVal sName As String) As [Property]
        Get
            ' Reading an unset name adds an empty property in this stub, so Has is true
            ' afterwards; ADOX raises an error for a name it does not have.
            If Not moValues.ContainsKey(sName) Then moValues(sName) = New [Property]
            Return moValues(sName)
        End Get
    End Property

    Friend Function Has(ByVal sName As String) As Boolean
        Return moValues.ContainsKey(sName)
    End Function

End Class

Public Class [Property]
    Public Property Value() As Object
End Class

''' <summary>
''' Only two members of ADO's DataTypeEnum are declared in this stub.
''' </summary>
Public Enum DataTypeEnum
    adDate = 7
    adBoolean = 11
End Enum
