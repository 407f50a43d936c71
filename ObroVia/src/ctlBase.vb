Option Strict Off
Option Explicit On

''' <summary>
''' The base of the program's user controls: when one loads, TranslateForm sets its texts through TL.
''' </summary>
Public Class ctlBase
    Inherits UserControl

    Protected Overridable Sub TranslateForm()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not DesignMode Then TranslateForm()
        MyBase.OnLoad(e)
    End Sub

End Class
