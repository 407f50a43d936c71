' Derives an Integer dictionary key from a periodicity byte and a compression byte. The instance
' Key passes its own two fields to the shared overload, so both forms give the same key for the
' same pair. When modOTError's filter accepts an exception, it is logged and the key is returned
' as zero.
Imports ObroVia

Public Structure tPC
    Public Periodicity As Byte
    Public Compression As Byte

#Region "PROPERTY ACCESS Key ================================================"

    Public Function Key() As Integer
        Const sMODULE_NAME As String = "tPC"
        Const sPROCEDURE_NAME As String = "Key"

        ' PURPOSE: Calculates the key for storing this value in a dictionary.

        Dim sNativeStackTraceInfo As String = String.Empty
        Dim nKey As Integer

        Try

            ' Delegating keeps instance keys and shared-call keys interchangeable for lookups.
            nKey = Key(Periodicity, Compression)

        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTraceInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTraceInfo, False)
        End Try

        Return nKey

    End Function
#End Region

#Region "SHARED METHOD Key(=================================================="
    Public Shared Function Key(ByVal nPeriodicity As Byte, ByVal nCompression As Byte) As Integer
        Const sMODULE_NAME As String = "tPC"
        Const sPROCEDURE_NAME As String = "Key"

        ' PURPOSE: Calculates the key for storing the pc array in a dictionary.

        Dim sNativeStackTraceInfo As String = String.Empty
        ' Stays zero if a caught exception occurs before assignment.
        Dim nKey As Integer

        Try

            Dim sPeriodComp As String

            ' Periodicity 5 and compression 12 give "5;12". The separator keeps 1,23 ("1;23")
            ' distinct from 12,3 ("12;3").
            sPeriodComp = nPeriodicity.ToString & ";" & nCompression.ToString
            ' Distinct pairs can still share a hash value.
            nKey = sPeriodComp.GetHashCode
        Catch ex As System.Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackTraceInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTraceInfo, False)
        End Try

        Return nKey

    End Function
#End Region
End Structure
