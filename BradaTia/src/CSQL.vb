' Splits a SQL statement into its source, where-clause and order-by parts so each can be read or
' replaced on its own, then joins them back. Setting SQL runs Initialize, which fills all three
' fields, and reading SQL runs GetFullSQL, which joins them in source, criteria, sort order. The
' Source, Criteria and Sort properties read or overwrite one field each. Criteria and Sort keep
' their leading keywords. The fields start as Nothing, so SQL, or all three parts, must be set
' before SQL is read.
Imports ObroVia

<Microsoft.VisualBasic.ComClass("58C89452-F966-4971-91AC-D3F12FF64A7F", "E3F92D21-4DA8-4A96-A910-342EA2E8E4E9")> Public Class CSQL
    Private msSource As String
    Private msCriteria As String
    Private msSort As String

    ''' <summary>
    ''' Initializes a new SQL command in pieces.  Strips out the Order By and Where parts.
    ''' </summary>
    Private Sub Initialize(ByVal sSQL As String)
        Dim i As Integer
        ' The order-by clause is cut off first, so the where clause found next cannot carry the
        ' sort with it. The match ignores case and takes the first occurrence. For example,
        ' "SELECT * FROM T WHERE a=1 ORDER BY b" gives msSort "ORDER BY b" and leaves "SELECT *
        ' FROM T WHERE a=1".
        i = InStr(sSQL, "order by ", CompareMethod.Text)
        ' InStr returns a 1-based position, or 0 when the text is absent, and 0 counts as False
        ' here.
        If i Then
            msSort = Trim(Mid$(sSQL, i))
            sSQL = Trim(Left$(sSQL, i - 1))
        Else
            msSort = ""
        End If

        ' Continuing the example, msCriteria becomes "WHERE a=1" and "SELECT * FROM T" remains as
        ' the source.
        i = InStr(sSQL, "where ", CompareMethod.Text)
        If i Then
            msCriteria = Trim(Mid$(sSQL, i))
            sSQL = Trim(Left$(sSQL, i - 1))
        Else
            msCriteria = ""
        End If
        msSource = Trim(sSQL)
    End Sub

    ''' <summary>
    ''' Combines the parts back into one command string.  We'll want to re-order the parts ourselves
    '''   so we can put the criteria in the best place.
    ''' </summary>
    Private Function GetFullSQL() As String
        ' Parts are joined with single spaces, and empty parts are skipped, so no extra spaces
        ' appear.
        GetFullSQL = msSource
        If msCriteria.Length > 0 Then
            GetFullSQL = GetFullSQL & " " & msCriteria
        End If
        If msSort.Length > 0 Then
            GetFullSQL = GetFullSQL & " " & msSort
        End If
    End Function

    Public Property SQL() As String
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                SQL = GetFullSQL()
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
        Set(ByVal value As String)
            Initialize(value)
        End Set
    End Property

    Public Property Source() As String
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                Source = msSource
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
        Set(ByVal value As String)
            ' Trims the value but does not parse it, so text given here stays exactly as written
            ' apart from the ends.
            msSource = value.Trim
        End Set
    End Property

    Public Property Criteria() As String
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                Criteria = msCriteria
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
        Set(ByVal value As String)
            msCriteria = value.Trim
        End Set
    End Property

    Public Property Sort() As String
        Get
            Dim sErrSource As String = String.Empty ' Assume the error source is unknown
            Try
                Sort = msSort
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sErrSource)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrSource, False)
            End Try
        End Get
        Set(ByVal value As String)
            msSort = value.Trim
        End Set
    End Property
End Class
