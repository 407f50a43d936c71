Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Reads and writes script files as text.
''' </summary>
Friend Class CFile

    Friend Shared Function Load(ByVal sPath As String) As String
        Return File.ReadAllText(sPath)
    End Function

    Friend Shared Sub Save(ByVal sPath As String, ByVal sText As String)
        Directory.CreateDirectory(Path.GetDirectoryName(sPath))
        File.WriteAllText(sPath, sText)
    End Sub

End Class
