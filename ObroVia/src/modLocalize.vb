Imports System.Runtime.InteropServices

Public Module modLocalize

Public Function TL(ByVal sFormat As String, ByVal ParamArray asArguments() As Object) As String

    Dim sNativeInfo As String = String.Empty

    Try
        ' Convert to translated format
        sFormat = TranslateString(sFormat)

        ' handle control characters
        sFormat = Replace(sFormat, "\n", vbNewLine, , , vbTextCompare)
        sFormat = Replace(sFormat, "\t", vbTab, , , vbTextCompare)

        ' Loop through each argument to sFormat, starting with the last
        Dim i As Integer
        ' Go from the last argument down so "%10" is replaced before "%1"; otherwise "%1" would
        ' match its prefix and leave a stray "0".
        For i = UBound(asArguments) To 0 Step -1
            If (asArguments(i) Is Nothing) Then
                'VB6 did have convert Nothing to String ""
                sFormat = Replace(sFormat, "%" & CStr(i + 1), "(nothing)")
            Else
                ' Replace all instances of this argument with its string equivalent
                sFormat = Replace(sFormat, "%" & CStr(i + 1), asArguments(i).ToString)
            End If
        Next

        ' If an exception is caught below, this is never reached and the caller gets Nothing.
        TL = sFormat

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

    End Try

End Function

Private Function TranslateString(sFormat As String) As String

    TranslateString = sFormat


End Function

Public Sub InitializeLocalization(sPath As String, sADOCNS As String)

    Dim sNativeInfo As String = String.Empty

    Try

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)

        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

    End Try

End Sub

End Module
