Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Reading the program's INI files (text files of [Section] and Item=Value lines).
''' </summary>
Public Module modINI

    ''' <summary>
    ''' The sections of the program's own INI file.
    ''' </summary>
    Public Enum enuIniSection
        enuIniSectionGeneral
    End Enum

    ''' <summary>
    ''' The value of sItem in section sSection of the INI file sPath; sDefault when the file, the
    ''' section or the item is missing. Section and item names ignore case.
    ''' </summary>
    Public Function LoadStringFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String
        If String.IsNullOrEmpty(sPath) OrElse Not File.Exists(sPath) Then Return sDefault
        Dim bInSection As Boolean
        For Each sLine As String In File.ReadAllLines(sPath)
            sLine = sLine.Trim()
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                bInSection = String.Equals(sLine.Substring(1, sLine.Length - 2).Trim(), sSection, StringComparison.OrdinalIgnoreCase)
            ElseIf bInSection AndAlso sLine.Contains("=") Then
                Dim nPos As Integer = sLine.IndexOf("="c)
                If String.Equals(sLine.Substring(0, nPos).Trim(), sItem, StringComparison.OrdinalIgnoreCase) Then
                    Return sLine.Substring(nPos + 1).Trim()
                End If
            End If
        Next
        Return sDefault
    End Function

End Module
