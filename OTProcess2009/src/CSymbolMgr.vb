' Keeps a process-wide registry of CSymbol objects and a cache of field-name strings built from
' DAO recordsets. Symbols are registered and unregistered by reference. The focus-list and
' stack-trace methods walk the registry in insertion order. RecordsetFields builds a
' pipe-delimited, upper-case list of a recordset's column names once per recordset name and symbol
' type, and serves later calls from the cache until ResetFields empties it. Each public member
' wraps its work in a filtered catch that logs the exception with extra native-exception text and
' then falls through to its type's default result.
Option Strict On
Option Explicit On


Imports ObroVia.modOTError
Imports OTPatternEngine2009.modOTPatternEngine
Imports ObroVia.modGeneral
Imports ObroVia.modConstants

''' <summary>
''' Exposes the class to COM under the class and interface GUIDs defined in modGUIDs, so those IDs
''' must not change while clients depend on them.
''' </summary>
<Microsoft.VisualBasic.ComClass(CSymbolMgrClassID, CSymbolMgrInterfaceID)> _
Public Class CSymbolMgr

    '**************************************************
    '   Private variables
    '**************************************************
    Private mcolSymbols As New List(Of CSymbol)
    ''' <summary>
    ''' Keyed by recordset name, a semicolon and the symbol type's enum name. Each value is that
    ''' recordset's search string, and only ResetFields removes entries.
    ''' </summary>
    Private mcolFields As New SortedList(Of String, String)

    ''' <summary>
    ''' Call this when recordset layouts may have changed, since RecordsetFields otherwise keeps
    ''' returning the first string it built for each key.
    ''' </summary>
    Public Sub ResetFields()

        Dim sSource As String = String.Empty

        Try
            mcolFields.Clear()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            ' The filter runs before the stack unwinds and receives the native exception pointers
            ' and sSource. It decides whether the exception is caught here at all. Whatever
            ' sSource holds afterwards is appended to the logged stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
        End Try

    End Sub
    Public Sub AddSymbolObjectReference(ByVal oSymbol As CSymbol)

        Dim sSource As String = String.Empty

        Try
            If mcolSymbols Is Nothing Then Exit Sub
            ' List.Contains keeps a symbol from being registered twice, so a single Remove call is
            ' enough to unregister it.
            If mcolSymbols.Contains(oSymbol) Then Exit Sub
            mcolSymbols.Add(oSymbol)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
        End Try

    End Sub

    Public Sub RemoveSymbolObjectReference(ByVal oSymbol As CSymbol)

        Dim sSource As String = String.Empty

        Try

            If mcolSymbols Is Nothing Then Exit Sub
            ' Remove drops only the first match and does nothing when the symbol is not
            ' registered.
            mcolSymbols.Remove(oSymbol)
           

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
        End Try
    End Sub


    '**************************************************
    '   Symbol functions
    '**************************************************
    Public Sub SymbolsReleaseFocusList()

        Dim sSource As String = String.Empty

        Try

            ' An exception from one symbol ends the loop, so symbols later in the list miss the
            ' call.
            For i As Integer = 0 To mcolSymbols.Count - 1
                Dim SymbolObject As CSymbol = mcolSymbols.Item(i)
                SymbolObject.ReleaseFocusList()
            Next

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
        End Try
    End Sub

    Public Sub SymbolsAcquireFocusList()

        Dim sSource As String = String.Empty

        Try

            For i As Integer = 0 To mcolSymbols.Count - 1
                Dim SymbolObject As CSymbol = mcolSymbols.Item(i)
                SymbolObject.AcquireFocusList()
            Next

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
        End Try
    End Sub


    ''' <summary>
    ''' The number of CSymbol objects in the list
    ''' </summary>
    ''' <history>
    ''' 	8/25/2009	Created
    ''' </history>
    Public ReadOnly Property Count() As Integer
        Get
            Dim sSource As String = String.Empty

            Try

                ' If an exception is caught here, the getter falls through and returns 0.
                Return mcolSymbols.Count

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
            End Try

        End Get
    End Property

    Public Function SymbolStackTrace() As String

        Dim sSource As String = String.Empty

        Try
            Dim sTemp, sCrLf As String

            sCrLf = vbCrLf

            sTemp = ""
            ' Each symbol adds a header line carrying its Symbol text, then its stack trace or a
            ' placeholder, then a blank line. An empty registry returns an empty string.
            For i As Integer = 0 To mcolSymbols.Count - 1
                Dim SymbolObject As CSymbol = mcolSymbols.Item(i)
                sTemp = sTemp & "--- " & SymbolObject.Symbol & " ---------------------------------------" & sCrLf
                If SymbolObject.moStackTrace Is Nothing Then
                    sTemp = sTemp & " Stacktrace - Nothing" & sCrLf & sCrLf
                Else
                    sTemp = sTemp & SymbolObject.moStackTrace.ToString() & sCrLf & sCrLf
                End If
            Next

            Return sTemp

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try

    End Function


    ''' <summary>
    ''' Universal add recordset fields function. The user can provide the symbol type to ensure the ability
    '''    to find column mismatches.
    ''' </summary>
    ''' <history>
    ''' 	8/6/2009	Created
    ''' </history>
    Public Function RecordsetFields(ByVal rs As dao.Recordset, ByVal nSymbolType As ObroVia.enuSymbolType) As String
        Dim sSource As String = String.Empty

        Try
            Dim sSearchString As String
            ' Example: a recordset named Daily and a symbol type member named X give the key
            ' "Daily;X". The same table read for two symbol types is therefore cached twice.
            Dim sKey As String = rs.Name & ";" + nSymbolType.ToString()

            ' A hit returns the stored string even if the recordset's columns have changed since
            ' it was built.
            If mcolFields.ContainsKey(sKey) Then
                Return CStr(mcolFields.Item(sKey))
            Else
                sSearchString = RecordsetSearchString(rs)
                mcolFields.Add(sKey, sSearchString)
                Return sSearchString
            End If

        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sSource)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sSource, False)
        End Try

    End Function

    Private Function RecordsetSearchString(ByVal rs As dao.Recordset) As String
        Dim sSearchString As String
        Dim i As Integer
        If Not rs Is Nothing Then
            ' Example: fields Open and close give "|OPEN|CLOSE|". The pipe on both sides of every
            ' name lets a search for "|NAME|" match whole names only. With no fields the result is
            ' "|", and a Nothing recordset yields Nothing.
            For i = 0 To rs.Fields.Count - 1
                'Note: This must be upper character. Otherwise won't match all.
                ' The design is that anything stored upper will be compared upper. 
                sSearchString = sSearchString & "|" & UCase(rs.Fields.Item(i).Name)
            Next
            sSearchString = sSearchString + "|"
        End If
        RecordsetSearchString = sSearchString
    End Function


End Class
