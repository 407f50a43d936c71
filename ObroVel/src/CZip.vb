Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' Unpacks the zipped files a download receives (SharpZipLib).
''' </summary>
Public Class CZip

    Public Shared Sub UnZip(ByVal sZipFile As String, ByVal sFolder As String)
        Call New FastZip().ExtractZip(sZipFile, sFolder, Nothing)
    End Sub

End Class
