Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The Toolbars window: one line a toolbar, ticked while it is shown.
''' </summary>
Friend Class frmToolBars
    Inherits frmBase

    Friend WithEvents lstToolBars As New CheckedListBox
    Friend WithEvents cmdClose As New Button

    Public Sub New()
        MyBase.New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        ClientSize = New Size(200, 160)
        lstToolBars.SetBounds(8, 8, 184, 112)
        lstToolBars.CheckOnClick = True
        cmdClose.SetBounds(112, 128, 80, 24)
        Controls.AddRange(New Control() {lstToolBars, cmdClose})
        ' goToolBars must already be set by CToolBars.Initialize; the ticks show which toolbars
        ' were visible when this window was made.
        For Each oToolBar As CToolBar In goToolBars.ToolBars
            ' Each item is the toolbar's name, which ItemCheck hands back to ShowToolBar or
            ' HideToolBar.
            lstToolBars.Items.Add(oToolBar.Name, oToolBar.Form.Visible)
        Next
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Toolbars")
        cmdClose.Text = TL("Close")
    End Sub

    ''' <summary>
    ''' ItemCheck is raised before the tick changes, so the new state comes from e.NewValue.
    ''' </summary>
    Private Sub lstToolBars_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lstToolBars.ItemCheck
        If e.NewValue = CheckState.Checked Then
            goToolBars.ShowToolBar(CStr(lstToolBars.Items(e.Index)))
        Else
            goToolBars.HideToolBar(CStr(lstToolBars.Items(e.Index)))
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        ' ShowToolbarsForm makes a new window once this one is disposed.
        Close()
    End Sub

End Class
