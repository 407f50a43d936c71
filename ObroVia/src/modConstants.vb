Option Strict Off
Option Explicit On

''' <summary>
''' Constants shared by the parts: line breaks of log texts and the chart colours. Colours are
''' Windows (OLE) values, &amp;H00BBGGRR: red in the low byte.
''' </summary>
Public Module modConstants

    Public Const NEW_LINE As String = vbCrLf
    Public Const NEW_LINE2 As String = vbCrLf & vbCrLf

    Public Const BLACK As Integer = &H0
    Public Const BRIGHTBLUE As Integer = &HFF0000
    Public Const BRIGHTGREEN As Integer = &HFF00
    Public Const BRIGHTRED As Integer = &H80FF
    Public Const BRIGHTYELLOW As Integer = &HFFFF
    Public Const LIGHTYELLOW As Integer = &HC0FFFF
    Public Const MEDIUMBLUE As Integer = &HC00000
    Public Const MEDIUMGREEN As Integer = &HC000
    Public Const MEDIUMGREY As Integer = &HC0C0C0
    Public Const MEDIUMRED As Integer = &HC0
    Public Const DARKGREEN As Integer = &H8000
    Public Const DARKGREY As Integer = &H808080

End Module
