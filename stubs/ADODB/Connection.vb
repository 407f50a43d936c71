Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

' Stand-in for ADODB (ActiveX Data Objects) over the Jet OLE DB provider, which can't be had here.
' The database named by "Data Source=" in the connection string is a SQLite file (DAO.JetSQL).

''' <summary>
''' A connection to a database file.
''' </summary>
Public Class Connection

    Private moConn As SqliteConnection

    Public Property ConnectionString() As String

    Public Sub Open(Optional ByVal sConnectionString As String = Nothing)
        If sConnectionString IsNot Nothing Then ConnectionString = sConnectionString
        moConn = DAO.JetSQL.OpenConnection(Regex.Match(ConnectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim(""""c), False)
    End Sub

    Public Sub Close()
        moConn.Close()
    End Sub

    ''' <summary>
    ''' The open SQLite connection, for the ADOX stand-in.
    ''' </summary>
    Public ReadOnly Property SqliteConnection() As SqliteConnection
        Get
            Return moConn
        End Get
    End Property

End Class

Public Enum DataTypeEnum
    adDate = 7
    adBoolean = 11
End Enum
