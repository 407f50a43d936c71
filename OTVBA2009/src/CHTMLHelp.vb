Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia

''' <summary>
''' Opens a compiled help file (.chm) on its contents, index or search page through the system's
''' help viewer. Where there is no file or no viewer, the user is told (unless tested
''' automatically) and the log says so.
''' </summary>
Public Class CHTMLHelp

    Public Shared Sub DisplayContents(ByVal oParent As Control, ByVal sHelpFile As String)
        Display(oParent, sHelpFile, HelpNavigator.TableOfContents)
    End Sub

    Public Shared Sub DisplayIndex(ByVal oParent As Control, ByVal sHelpFile As String)
        Display(oParent, sHelpFile, HelpNavigator.Index)
    End Sub

    Public Shared Sub DisplaySearch(ByVal oParent As Control, ByVal sHelpFile As String)
        Display(oParent, sHelpFile, HelpNavigator.Find)
    End Sub

    Private Shared Sub Display(ByVal oParent As Control, ByVal sHelpFile As String, ByVal nNavigator As HelpNavigator)
        Dim sReason As String
        If File.Exists(sHelpFile) Then
            Try
                Help.ShowHelp(oParent, sHelpFile, nNavigator)
                Exit Sub
            Catch ex As Exception
                sReason = ex.Message
            End Try
        Else
            sReason = TL("%1 was not found.", sHelpFile)
        End If
        modOTError.Log("Help is unavailable: {0}", sReason)
        If Not modMain.gbAutoTesting Then MsgBox(TL("Help is unavailable: %1", sReason), MsgBoxStyle.Information, TL("Help"))
    End Sub

End Class
