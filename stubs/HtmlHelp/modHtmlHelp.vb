Option Strict Off
Option Explicit On

Imports System.IO

' Stand-in for the Windows help and shell calls that can't be had here: HtmlHelp of hhctrl.ocx
' (compiled help files, .chm) and ShellExecute of shell32.dll (open a file or an address in its
' program). It opens what is asked for with a viewer of this machine where there is one, and
' otherwise says which file and topic could not be shown.

''' <summary>
''' The help and shell calls. LastFile, LastCommand and LastTopic keep the last request;
''' LastMessage what the user was told about it ("" when it was shown).
''' </summary>
Public Module modHtmlHelp

    Public Const HH_DISPLAY_TOPIC As Integer = 0
    Public Const HH_DISPLAY_TOC As Integer = 1
    Public Const HH_DISPLAY_INDEX As Integer = 2
    Public Const HH_DISPLAY_SEARCH As Integer = 3

    ' Help viewers for .chm files, and the desktop's opener for everything else.
    Private ReadOnly masHelpViewers() As String = {"xchm", "kchmviewer"}
    Private ReadOnly masOpeners() As String = {"xdg-open"}

    Public LastFile As String = ""
    Public LastCommand As Integer
    Public LastTopic As String = ""
    Public LastMessage As String = ""

    ''' <summary>
    ''' Shows help file pszFile on its contents, index or search page (uCommand); returns 0 when
    ''' nothing could be shown.
    ''' </summary>
    Public Function HtmlHelp(ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
        Return Show(pszFile, uCommand, "", masHelpViewers)
    End Function

    ''' <summary>
    ''' Shows topic dwData (a page of the help file) of help file pszFile.
    ''' </summary>
    Public Function HtmlHelpTopic(ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As String) As Integer
        Return Show(pszFile, uCommand, dwData, masHelpViewers)
    End Function

    ''' <summary>
    ''' Opens lpFile, a file or an internet address, in the program that shows it. As Windows does,
    ''' a result above 32 means success.
    ''' </summary>
    Public Function ShellExecute(ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        Return If(Show(lpFile, 0, "", masOpeners) = 0, 2, 42)
    End Function

    Private Function Show(ByVal sFile As String, ByVal nCommand As Integer, ByVal sTopic As String, ByVal asViewers() As String) As Integer
        Dim bAddress As Boolean = sFile.Contains("://")
        Dim sLocal As String = If(bAddress, sFile, sFile.Replace("\"c, Path.DirectorySeparatorChar))
        Dim sViewer As String = FindProgram(asViewers)

        LastFile = sFile
        LastCommand = nCommand
        LastTopic = sTopic
        LastMessage = ""
        If Not bAddress AndAlso Not File.Exists(sLocal) Then
            Tell(ObroVia.TL("%1 could not be shown%2: the file is not there.", sFile, If(sTopic = "", "", " (" & sTopic & ")")))
        ElseIf sViewer Is Nothing Then
            Tell(ObroVia.TL("%1 could not be shown%2: this machine has no program for it.", sFile, If(sTopic = "", "", " (" & sTopic & ")")))
        Else
            Process.Start(sViewer, """" & sLocal & """")
            Return 1
        End If
        Return 0
    End Function

    Private Function FindProgram(ByVal asNames() As String) As String
        For Each sDir As String In (Environment.GetEnvironmentVariable("PATH") & "").Split(Path.PathSeparator)
            For Each sName As String In asNames
                If sDir <> "" AndAlso File.Exists(Path.Combine(sDir, sName)) Then Return Path.Combine(sDir, sName)
            Next
        Next
        Return Nothing
    End Function

    Private Sub Tell(ByVal sMessage As String)
        LastMessage = sMessage
        ObroVia.modOTError.Log(sMessage)
        If Not ObroVia.modMain.gbAutoTesting Then MessageBox.Show(sMessage, ObroVia.TL("Help"), MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Module
