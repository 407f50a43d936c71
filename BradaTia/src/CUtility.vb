Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Helpers for the main window's menus.
''' </summary>
Public Class CUtility

    ''' <summary>
    ''' Opens in the browser the address kept under sSection/sKey of the INI file sIniPath; in it,
    ''' %1 stands for the customer number and %2 for sParameters.
    ''' </summary>
    Public Shared Sub JumpToWeb(ByVal sCustomerNumber As String, ByVal sIniPath As String, ByVal sSection As String, ByVal sKey As String, ByVal sParameters As String)
        Dim sURL As String = ReadIniString(sIniPath, sSection, sKey)
        If sURL.Length > 0 Then HHCtrl.ShellExecute(0, "open", ObroVia.TL(sURL, sCustomerNumber, sParameters), "", "", 1)
    End Sub

    ''' <summary>
    ''' The value of sKey in [sSection] of a Windows INI file, or "".
    ''' </summary>
    Public Shared Function ReadIniString(ByVal sIniPath As String, ByVal sSection As String, ByVal sKey As String) As String
        Dim sFile As String = sIniPath.Replace("\"c, Path.DirectorySeparatorChar)
        Dim bInSection As Boolean

        If Not File.Exists(sFile) Then Return ""
        For Each sLine As String In File.ReadAllLines(sFile)
            sLine = sLine.Trim()
            If sLine.StartsWith("[") Then
                bInSection = String.Equals(sLine.Trim("["c, "]"c), sSection, StringComparison.OrdinalIgnoreCase)
            ElseIf bInSection AndAlso sLine.Contains("=") AndAlso String.Equals(sLine.Substring(0, sLine.IndexOf("="c)).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then
                Return sLine.Substring(sLine.IndexOf("="c) + 1).Trim()
            End If
        Next
        Return ""
    End Function

End Class
