Option Strict Off
Option Explicit On

''' <summary>
''' Keeps each toolbar's place, size, orientation and visibility in the program's INI (goIni),
''' under "Toolbar " and the toolbar's name.
''' </summary>
Friend Class CPersistToolBar

    Private Const INI_SECT_TOOLBAR As String = "Toolbar "

    Public Sub Save(ByVal oToolBar As CToolBar)
        Dim sSection As String = INI_SECT_TOOLBAR & oToolBar.Name
        goIni.SaveFormPosition(oToolBar.Form, sSection)
        goIni.SaveData(sSection, "Visible", oToolBar.Form.Visible)
        goIni.SaveData(sSection, "Size", oToolBar.Size)
        goIni.SaveData(sSection, "Vertical", oToolBar.Vertical)
        goIni.SaveData(sSection, "Align", oToolBar.Align)
    End Sub

    ''' <summary>
    ''' Lays the toolbar out as it was saved; returns whether it was visible (False when never saved).
    ''' </summary>
    Public Function Restore(ByVal oToolBar As CToolBar) As Boolean
        Dim sSection As String = INI_SECT_TOOLBAR & oToolBar.Name
        oToolBar.Align = goIni.LoadData(sSection, "Align", enuTB_Align.TB_FLOATING)
        oToolBar.Vertical = goIni.LoadData(sSection, "Vertical", False)
        oToolBar.Size = goIni.LoadData(sSection, "Size", enuTB_Size.TB_ICON_ONLY)
        Dim szTB As Size = oToolBar.Form.Size
        goIni.RestoreFormPosition(oToolBar.Form, sSection, oToolBar.Form.Location, szTB)
        oToolBar.Form.Size = szTB
        Return goIni.LoadData(sSection, "Visible", False)
    End Function

End Class
