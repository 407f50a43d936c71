Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' What the main window asks of the web service (goWebComm): Help > Registration's subscription
''' check, and the message center's new messages on the periodic tasks' timer, told once beside the
''' window's bottom-right corner (the window is the program's goMainWindow, IWindowInfo).
''' </summary>
Partial Public Class mdiMain
    Implements IWindowInfo

    Private Sub tmrPeriodicTasks_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrPeriodicTasks.Tick
        If goWebComm Is Nothing Then Exit Sub
        Dim sBaseURL As String = CUtility.ReadIniString(AppPath() & "\Database\OTWeb.ini", "OT2009_URLs", "MessageCenter").Replace("%1", "")
        goWebComm.CheckForNewMessages(CreateObject("OT2009.CCtrlSignalWatch"), AppPath() & "\OT.otd", sBaseURL, goSecurity.CustomerNumber)
    End Sub

    ''' <summary>
    ''' Help > Registration's subscription check, with the data service's login ([Data] User and
    ''' Password of the INI; the program keeps no CD key). Not subscribed: the licence is loaded again
    ''' and the status says so. A service that can't be reached answers "subscribed" and changes nothing.
    ''' </summary>
    Private Sub CheckSubscription()
        If goWebComm Is Nothing OrElse goWebComm.DoSubscriptionCheck(goGlobals.goIni.LoadData("Data", "User", ""), goGlobals.goIni.LoadData("Data", "Password", ""), "") Then Exit Sub
        goSecurity.Initialize()
        sbMain.Text = TL("Not subscribed: %1", goOTProcessCallback.Edition(True))
    End Sub

    Private ReadOnly Property WindowHandle() As Integer Implements IWindowInfo.Handle
        Get
            Return Handle.ToInt32()
        End Get
    End Property

    Private ReadOnly Property WindowLeft() As Integer Implements IWindowInfo.Left
        Get
            Return Left
        End Get
    End Property

    Private ReadOnly Property WindowTop() As Integer Implements IWindowInfo.Top
        Get
            Return Top
        End Get
    End Property

    Private ReadOnly Property WindowWidth() As Integer Implements IWindowInfo.Width
        Get
            Return Width
        End Get
    End Property

    Private ReadOnly Property WindowHeight() As Integer Implements IWindowInfo.Height
        Get
            Return Height
        End Get
    End Property

    Private Sub MoveIt(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) Implements IWindowInfo.MoveIt
        SetBounds(nLeft, nTop, nWidth, nHeight)
    End Sub

End Class
