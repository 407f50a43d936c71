Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' What mdiMain's handlers call and no designer file holds: the child-window arrangement (Tile,
''' TileLock, mnTileMode), CancelProcess, the window's own events and the busy cursor it gives the
''' program as goMouse.
''' </summary>
Partial Public Class mdiMain
    Implements INSMouse

    ''' <summary>
    ''' The arrangement that Arrange Automatically applies again; the last one chosen.
    ''' </summary>
    Private mnTileMode As MdiLayout = MdiLayout.Cascade
    Private mbTileLock As Boolean
    Private ReadOnly moBusy As New BradaTia.CBusy

    ''' <summary>
    ''' While True (Window > Arrange Automatically checked), the child windows are arranged again
    ''' whenever the main window is resized.
    ''' </summary>
    Public Property TileLock() As Boolean
        Get
            Return mbTileLock
        End Get
        Set(ByVal bLock As Boolean)
            mbTileLock = bLock
            mnuWindowArrangeAutomatically.Checked = bLock
        End Set
    End Property

    ''' <summary>
    ''' Arranges the child windows as nMode and keeps nMode for Arrange Automatically. A call from a
    ''' resize (bFromResize) arranges only while TileLock is set; bForce arranges in any case.
    ''' </summary>
    Public Sub Tile(ByVal nMode As MdiLayout, ByVal bForce As Boolean, ByVal bFromResize As Boolean)
        mnTileMode = nMode
        If bForce OrElse (bFromResize AndAlso mbTileLock) Then
            LayoutMdi(nMode)
        End If
    End Sub

    ''' <summary>
    ''' Stops the process that is running (a mode change or a new command cancels it first).
    ''' </summary>
    Public Sub CancelProcess() Implements IOTProcessStatus.CancelProcess
        If BradaTia.goOTProcessCallback IsNot Nothing Then BradaTia.goOTProcessCallback.Cancel()
        moBusy.Reset()
    End Sub

    Private Sub mdiMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        CancelProcess()
        TerminateToolBars()
        BradaTia.goGlobals.ExitStarted = True
        If BradaTia.goGlobals.goIni IsNot Nothing Then BradaTia.goGlobals.goIni.SaveFormPosition(Me)
    End Sub

    Private Sub mdiMain_Move(ByVal sender As Object, ByVal e As EventArgs)
        CalculateClientAreaOffsets()
    End Sub

    Private Sub mdiMain_Resize(ByVal sender As Object, ByVal e As EventArgs)
        CalculateClientAreaOffsets()
        If WindowState <> FormWindowState.Minimized Then Tile(mnTileMode, False, True)
    End Sub

    ''' <summary>
    ''' The Window menu (disabled by the designer) serves while child windows are open.
    ''' </summary>
    Private Sub mdiMain_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
        mnuWindows.Enabled = MdiChildren.Length > 0
    End Sub

    ''' <summary>
    ''' The splash picture covers the child windows' area while the program starts; it goes once the
    ''' main window shows.
    ''' </summary>
    Private Sub mdiMain_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        picSplash.Visible = False
    End Sub

    Public Sub Busy() Implements INSMouse.Busy
        moBusy.Busy()
    End Sub

    Public Sub Done() Implements INSMouse.Done
        moBusy.Done()
    End Sub

    Public Sub Reset() Implements INSMouse.Reset
        moBusy.Reset()
    End Sub

    Public Property Dragging() As Boolean Implements INSMouse.Dragging
        Get
            Return moBusy.Dragging
        End Get
        Set(ByVal bDragging As Boolean)
            moBusy.Dragging = bDragging
        End Set
    End Property

    Public Property DropSupported() As Boolean Implements INSMouse.DropSupported
        Get
            Return moBusy.DropSupported
        End Get
        Set(ByVal bSupported As Boolean)
            moBusy.DropSupported = bSupported
        End Set
    End Property

End Class
