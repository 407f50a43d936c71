Option Strict Off
Option Explicit On

Imports Mono.Data.Sqlite

' Stand-in for DAO's Recordset, Fields and Field (see Database.vb). A recordset holds the rows
' its query returned.

Public Class Recordset

    Private ReadOnly msName As String
    Private ReadOnly moFields As Fields
    Friend ReadOnly moRows As New List(Of Object())
    Friend mnPos As Integer

    Friend Sub New(ByVal sName As String, ByVal oCmd As SqliteCommand)
        msName = sName
        Using oReader As SqliteDataReader = oCmd.ExecuteReader()
            Dim asNames(oReader.FieldCount - 1) As String
            For i As Integer = 0 To asNames.Length - 1
                asNames(i) = oReader.GetName(i)
            Next
            moFields = New Fields(Me, asNames)
            While oReader.Read()
                Dim avRow(asNames.Length - 1) As Object
                oReader.GetValues(avRow)
                moRows.Add(avRow)
            End While
        End Using
    End Sub

    ''' <summary>
    ''' The SQL the recordset was opened with.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return mnPos >= moRows.Count
        End Get
    End Property

    Public Sub MoveNext()
        If EOF Then Throw New InvalidOperationException("No current record.")
        mnPos += 1
    End Sub

    Public ReadOnly Property Fields() As Fields
        Get
            Return moFields
        End Get
    End Property

    ''' <summary>
    ''' Close only empties the rows, so afterwards EOF is True and a Field's Value throws "No
    ''' current record."; DAO instead makes a closed recordset unusable and raises an invalid-object
    ''' error on any use.
    ''' </summary>
    Public Sub Close()
        moRows.Clear()
    End Sub

End Class

''' <summary>
''' The columns of a recordset or table, by position or name.
''' </summary>
Public Class Fields
    Implements IEnumerable

    Private ReadOnly moFields As New List(Of Field)

    Friend Sub New(ByVal oRecordset As Recordset, ByVal asNames() As String)
        For i As Integer = 0 To asNames.Length - 1
            moFields.Add(New Field(oRecordset, asNames(i), i))
        Next
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return moFields.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vIndex As Object) As Field
        Get
            Return FindItem(moFields, vIndex, Function(oField) oField.Name)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return moFields.GetEnumerator()
    End Function

End Class

Public Class Field

    Private ReadOnly moRecordset As Recordset
    Private ReadOnly msName As String
    Private ReadOnly mnOrdinal As Integer

    Friend Sub New(ByVal oRecordset As Recordset, ByVal sName As String, ByVal nOrdinal As Integer)
        moRecordset = oRecordset
        msName = sName
        mnOrdinal = nOrdinal
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    ''' <summary>
    ''' The value in the current record (DBNull for a null).
    ''' </summary>
    Public ReadOnly Property Value() As Object
        Get
            ' Value can only be read here, while DAO's Field.Value can also be set on a record
            ' being edited.
            If moRecordset Is Nothing OrElse moRecordset.EOF Then Throw New InvalidOperationException("No current record.")
            Return moRecordset.moRows(moRecordset.mnPos)(mnOrdinal)
        End Get
    End Property

End Class
