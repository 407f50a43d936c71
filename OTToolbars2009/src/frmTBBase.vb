Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The base of the toolbar windows: a small floating window whose buttons CToolBar lays out for its
''' size and orientation. Each toolbar names itself (TBName) and places its buttons in InitTBControls;
''' a button's Tag is its hover hint.
''' </summary>
Friend MustInherit Class frmTBBase
    Inherits frmBase

    Protected moToolBar As CToolBar
    Private ReadOnly moToolTip As New ToolTip

    Public Sub New()
        MyBase.New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        moToolBar = New CToolBar(True)
        moToolBar.Form = Me
    End Sub

    Public ReadOnly Property ToolBar() As CToolBar
        Get
            Return moToolBar
        End Get
    End Property

    Public MustOverride ReadOnly Property TBName() As String
    Public MustOverride Sub InitTBControls()
    Public MustOverride Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
    Public MustOverride Sub ResizeTB()
    Public MustOverride Sub ModeChange(ByVal nMode As ObroVia.enuMode)

    ''' <summary>
    ''' Hides a control that the toolbar's layout doesn't show; bSkip set leaves it as it is.
    ''' </summary>
    Public Overridable Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        If Not bSkip Then oCtrl.Visible = False
    End Sub

    ''' <summary>
    ''' The button's image shows the form's background where it has oColor.
    ''' </summary>
    Protected Sub MakeTransparent(ByVal oButton As ButtonBase, ByVal oColor As Color)
        Dim oBitmap As Bitmap = TryCast(oButton.Image, Bitmap)
        If oBitmap IsNot Nothing Then oBitmap.MakeTransparent(oColor)
    End Sub

    ''' <summary>
    ''' Takes the focus from the button just pressed.
    ''' </summary>
    Protected Sub HideFocus()
        ActiveControl = Nothing
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Text = TL(TBName)
        For Each oCtrl As Control In Controls
            If oCtrl.Tag IsNot Nothing Then moToolTip.SetToolTip(oCtrl, CStr(oCtrl.Tag))
        Next
    End Sub


    ''' <summary>
    ''' The user's close hides the toolbar, which CToolBars shows again.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

End Class
