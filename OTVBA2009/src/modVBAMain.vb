Option Strict Off
Option Explicit On

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' Globals of the script IDE.
''' </summary>
Public Module modVBAMain

    ''' <summary>
    ''' The owner of the IDE and of compiling; CIDE.GetInstance sets it.
    ''' </summary>
    Public goIDE As CIDE

    ''' <summary>
    ''' Shows script folders that are not projects (lists, strategies, alerts) in the IDE's tree.
    ''' </summary>
    Public gbDebug As Boolean

    ''' <summary>
    ''' Gives the editor Visual Basic's keywords beside the script language's functions.
    ''' </summary>
    Public mbADVANCDEDMODE As Boolean = True

    ''' <summary>
    ''' The script language's assembly below AppPath; its functions fill the editor's completion
    ''' list and the building blocks.
    ''' </summary>
    Public ReadOnly msLanguageDll() As String = {"\Dlls\OTLanguage2009.dll"}

    Private Const INVALID_FILE_CHARS As String = "\/:?*""<>|"

    ''' <summary>
    ''' sName with each character a file name can't hold (\/:?*"&lt;&gt;|) turned into "_".
    ''' </summary>
    Public Function FileNameFixup(ByVal sName As String) As String
        Dim oText As New System.Text.StringBuilder(sName)
        For nIndex As Integer = 0 To oText.Length - 1
            If INVALID_FILE_CHARS.IndexOf(oText(nIndex)) >= 0 OrElse Char.IsControl(oText(nIndex)) Then oText(nIndex) = "_"c
        Next
        Return oText.ToString()
    End Function

End Module
