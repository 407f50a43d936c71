' Declares what the toolbars can ask of the host window: the MDI frame's position, size, title and
' border metrics, status bar geometry and visibility, window state and handle, and the current
' mode. It also offers a few actions such as FLMove, retiling and mode bar status. modMain holds
' an implementation in goOTCallBack.
Imports System.Runtime.InteropServices

<Guid("3605D591-FD65-4FAB-B9FE-BEC75B791C77")> Public Interface INSToolbarsInfo

    Sub FLMove(ByVal fLeft As Single, ByVal fTop As Single)

    Property FLVisible() As Boolean

    ReadOnly Property MDILeft() As Single
    ReadOnly Property MDITop() As Single
    ReadOnly Property MDIWidth() As Single
    ReadOnly Property MDIHeight() As Single
    ReadOnly Property MDITitleHeight() As Single
    ReadOnly Property MDIBorderWidth() As Single
    ReadOnly Property MDIEnabled() As Boolean
    ReadOnly Property MDIMenuEnabled() As Boolean
    ReadOnly Property MDIWindowState() As Integer
    ReadOnly Property MDIWindowHandle() As Integer
    Sub MDIRetile()
    Sub MDISetModeBarStatus(ByVal bModeBarVisible As Boolean)

    ReadOnly Property MDISTBStatusBarTop() As Single
    ReadOnly Property MDISTBStatusBarHeight() As Single
    Property MDISTBStatusBarVisible() As Boolean
    Sub ShowChartBookCharts(ByVal bVisible As Boolean)
    ReadOnly Property Mode() As ObroVia.enuMode
End Interface
