Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Saves a plottable's parameters and line styles to a section of settings, and loads them back.
''' </summary>
Public Class CPlottableUtil

    ''' <summary>
    ''' Writes the keys LoadPlottable reads back: NumParams with one ParamName and Param pair per
    ''' index, and LineColor, LineWidth and LineStyle per line index.
    ''' </summary>
    Public Shared Sub SavePlottable(ByVal oPlottable As CPlottableBase, ByVal bSaveParameters As Boolean, ByVal bSaveLineStyles As Boolean, ByVal oIni As CIni, ByVal sSection As String)
        If bSaveParameters Then
            ' The count is stored because parameter names vary; without it LoadPlottable could not
            ' know how many pairs to read.
            oIni.SaveData(sSection, "NumParams", oPlottable.Parameters.Count)
            For n As Integer = 0 To oPlottable.Parameters.Count - 1
                oIni.SaveData(sSection, "ParamName" & n, oPlottable.Parameters.Keys(n))
                oIni.SaveData(sSection, "Param" & n, oPlottable.Parameters.Values(n))
            Next
        End If
        If bSaveLineStyles Then
            For n As Integer = 0 To oPlottable.NumLines - 1
                ' No line count is stored, so loading walks the target plottable's own NumLines
                ' instead.
                oIni.SaveData(sSection, "LineColor" & n, oPlottable.LineColor(n))
                oIni.SaveData(sSection, "LineWidth" & n, oPlottable.LineWidth(n))
                oIni.SaveData(sSection, "LineStyle" & n, oPlottable.LineStyle(n))
            Next
        End If
    End Sub

    ''' <summary>
    ''' What the section doesn't hold keeps the plottable's own value.
    ''' </summary>
    Public Shared Sub LoadPlottable(ByVal oPlottable As CPlottableBase, ByVal bLoadParameters As Boolean, ByVal bLoadLineStyles As Boolean, ByVal oIni As CIni, ByVal sSection As String)
        If bLoadParameters Then
            ' LoadData returns a number as a Double, which the loop bound converts; if NumParams
            ' is 0 or missing, nothing is read.
            For n As Integer = 0 To oIni.LoadData(sSection, "NumParams", 0) - 1
                Dim sName As String = oIni.LoadData(sSection, "ParamName" & n, "")
                ' The default's kind drives CIni's conversion: a known numeric parameter comes
                ' back as a Double, and an unknown name comes back as text.
                oPlottable.Parameters(sName) = oIni.LoadData(sSection, "Param" & n, If(oPlottable.Parameters.ContainsKey(sName), oPlottable.Parameters(sName), ""))
            Next
        End If
        If bLoadLineStyles Then
            For n As Integer = 0 To oPlottable.NumLines - 1
                ' A Color default makes LoadData rebuild the colour from the stored ARGB integer.
                oPlottable.LineColor(n) = oIni.LoadData(sSection, "LineColor" & n, oPlottable.LineColor(n))
                oPlottable.LineWidth(n) = oIni.LoadData(sSection, "LineWidth" & n, oPlottable.LineWidth(n))
                oPlottable.LineStyle(n) = oIni.LoadData(sSection, "LineStyle" & n, oPlottable.LineStyle(n))
            Next
        End If
    End Sub

End Class
