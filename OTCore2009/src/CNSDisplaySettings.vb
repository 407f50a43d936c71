''' <summary>
''' Answers line color, style and width queries for the ObroVia display-settings interface by
''' reading a section and item through the CIni given at construction, handing the caller's default
''' on to LoadData.
''' </summary>
Friend Class CNSDisplaySettings
    Implements ObroVia.INSDisplaySettings

    Private moIni As BradaTia.CIni

    Public Sub New(ByVal oIni As BradaTia.CIni)
        moIni = oIni
    End Sub

    ''' <summary>
    ''' Call only after the last lookup, because every lookup dereferences moIni.
    ''' </summary>
    Public Sub Dispose()
        'Called upon closedown to allow this object to dispose of any un-destroyed object references
        moIni = Nothing
    End Sub

    Private Function ObroVia_INSDisplaySettings_LineColor(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultColor As Integer) As Integer Implements ObroVia.INSDisplaySettings.LineColor
        Return moIni.LoadData(sSection, sItem, nDefaultColor)
    End Function

    Private Function ObroVia_INSDisplaySettings_LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As ObroVia.enuLineStyle) As ObroVia.enuLineStyle Implements ObroVia.INSDisplaySettings.LineStyle
        ' The enum is passed to LoadData as an Integer and the result cast back, so style values
        ' are read as plain integers.
        Return CType(moIni.LoadData(sSection, sItem, CInt(nDefaultLineStyle)), ObroVia.enuLineStyle)
    End Function

    Private Function ObroVia_INSDisplaySettings_LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short Implements ObroVia.INSDisplaySettings.LineWidth
        Return moIni.LoadData(sSection, sItem, nDefaultLineWidth)
    End Function

End Class
