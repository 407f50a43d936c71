Option Strict Off
Option Explicit On

Imports BradaTia

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The program's toolbars: Initialize creates them and puts them where they were; each is shown or
''' hidden by name, the Toolbars window (ShowToolbarsForm) lists them, and SaveToolBars keeps their
''' places in the program's INI (goGlobals.goIni).
''' </summary>
Public Class CToolBars

    Private ReadOnly mcolToolBars As New List(Of CToolBar)

    ''' <summary>
    ''' oToolbarExecute is the program's object that carries out the toolbars' commands.
    ''' </summary>
    Public Sub Initialize(ByVal oToolbarExecute As INSToolbarExecute)
        goToolbarExecute = oToolbarExecute
        goIni = goGlobals.goIni
        goPersist = New CPersistToolBar
        goToolBars = Me
        For Each frm As frmTBBase In New frmTBBase() {New frmTBSeasonality, New frmTBSnapShot}
            frm.InitTBControls()
            mcolToolBars.Add(frm.ToolBar)
            If goPersist.Restore(frm.ToolBar) Then frm.Show()
        Next
    End Sub

    Friend ReadOnly Property ToolBars() As List(Of CToolBar)
        Get
            Return mcolToolBars
        End Get
    End Property

    Friend ReadOnly Property Item(ByVal sName As String) As CToolBar
        Get
            Return mcolToolBars.Find(Function(oTB) String.Equals(oTB.Name, sName, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

    Public Sub ShowToolBar(ByVal sName As String)
        Item(sName).Form.Show()
    End Sub

    Public Sub HideToolBar(ByVal sName As String)
        Item(sName).Form.Hide()
    End Sub

    ''' <summary>
    ''' The Toolbars window, where each toolbar is shown or hidden.
    ''' </summary>
    Public Sub ShowToolbarsForm()
        If gfrmToolbars Is Nothing OrElse gfrmToolbars.IsDisposed Then gfrmToolbars = New frmToolBars
        gfrmToolbars.Show()
        gfrmToolbars.Activate()
    End Sub

    Public Sub SaveToolBars()
        For Each oToolBar As CToolBar In mcolToolBars
            goPersist.Save(oToolBar)
        Next
    End Sub

    ''' <summary>
    ''' Keeps the toolbars' places and closes their windows.
    ''' </summary>
    Public Sub Terminate()
        SaveToolBars()
        For Each oToolBar As CToolBar In mcolToolBars
            oToolBar.Form.Dispose()
        Next
        mcolToolBars.Clear()
        If gfrmToolbars IsNot Nothing Then gfrmToolbars.Dispose()
        gfrmToolbars = Nothing
    End Sub

End Class
