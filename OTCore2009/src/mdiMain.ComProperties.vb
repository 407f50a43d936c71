' Exposes the main MDI form's size, cursor, timer settings, menu states and status bar geometry as
' public properties, and the ComClass attribute makes them reachable from COM clients as well as
' .NET callers. Each getter reads one value from a form field, such as tmrGame or sbStatus, inside
' a Try whose Catch runs only when modOTError.FilterNativeException accepts the exception. The
' catch then passes the exception, Err's number and description, the stack trace and sNativeInfo
' to modOTError.LogError. After a caught failure the getter returns its type's default (0, False
' or the enum's zero value), because its result variable was never assigned. Setters write
' straight through with no Try.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia

<ComClass(mdiMain.ClassId, mdiMain.InterfaceId)> Partial Public Class mdiMain
    Implements IOTProcessStatus

    ''' <summary>
    ''' The compiler uses this value as the COM CLSID for the class. Changing it breaks any client
    ''' already registered against the old value.
    ''' </summary>
    Public Const ClassId As String = "DC98EBE4-E8A7-4C0A-A1F6-574D2C87E156"
    ''' <summary>
    ''' The COM interface ID that the compiler uses for the class interface generated from these
    ''' public members. It must stay stable for the same reason as ClassId.
    ''' </summary>
    Public Const InterfaceId As String = "A3575734-7962-4696-BBCC-241772701490"

    ''' <summary>
    ''' Declared with upper bound 4, so the array holds five MenuItem slots at indices 0 to 4. All
    ''' slots start as Nothing until code assigns them.
    ''' </summary>
    Public mnuFileSb(4) As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Upper bound 3 gives four slots at indices 0 to 3.
    ''' </summary>
    Public mnuWindowSb(3) As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Returns the form's outer Width in pixels widened to Single. A form 1024 pixels wide yields
    ''' 1024.0.
    ''' </summary>
    Public ReadOnly Property MDIScaleWidth() As Single
        Get
            Dim sNativeInfo As String = String.Empty
            ' The When filter is evaluated before the stack unwinds, so GetExceptionPointers still
            ' refers to the live exception. If the filter returns False, the exception is not
            ' caught here and propagates to the caller.
            Try
                MDIScaleWidth = Me.Width
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' Entering a VB Catch loads the caught exception into the Err object, which is why
                ' Err.Number and Err.Description carry meaningful values here. The native details
                ' are appended after a blank line under a fixed heading.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as MDIScaleWidth, using the form's outer Height. A caller cannot tell a 0
    ''' returned after a logged failure from a real measurement.
    ''' </summary>
    Public ReadOnly Property MDIScaleHeight() As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                MDIScaleHeight = Me.Height
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Translates between the form's Cursor and the enuMousePointers enum, using frmBase's two
    ''' conversion helpers, one in each direction.
    ''' </summary>
    Public Property MousePointer() As enuMousePointers
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Reading the current Cursor goes through ConvertCursorToMousePointer. A cursor
                ' that helper cannot map is handled by the helper, not here.
                MousePointer = frmBase.ConvertCursorToMousePointer(Me.Cursor)
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nMousePointer As enuMousePointers)
            ' The setter has no filter or logging. Any exception from the conversion or from
            ' assigning Cursor goes directly to the caller.
            Me.Cursor = frmBase.ConvertMousePointerToCursor(nMousePointer)
        End Set
    End Property

    ''' <summary>
    ''' Reports whether tmrAnimation is currently running. Like every timer getter below, it returns
    ''' False if its read failed and was logged.
    ''' </summary>
    Public Property tmrAnimationEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrAnimationEnabled = tmrAnimation.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            ' Assigning True starts tmrAnimation and assigning False stops it.
            tmrAnimation.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' The interval is the tick period of tmrAnimation as an Integer. It is exposed separately from
    ''' Enabled, so callers can change the period without toggling the timer.
    ''' </summary>
    Public Property tmrAnimationInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrAnimationInterval = tmrAnimation.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            ' Values are forwarded unchecked. Any range rule belongs to the timer's own Interval
            ' setter.
            tmrAnimation.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrGame, with the same filtered logging as the other getters.
    ''' </summary>
    Public Property tmrGameEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrGameEnabled = tmrGame.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            ' Turns tmrGame on or off directly.
            tmrGame.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrGame. A 0 after a logged failure is indistinguishable from a real value.
    ''' </summary>
    Public Property tmrGameInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrGameInterval = tmrGame.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrGame.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrPeriodicTasks.
    ''' </summary>
    Public Property tmrPeriodicTasksEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrPeriodicTasksEnabled = tmrPeriodicTasks.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            tmrPeriodicTasks.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrPeriodicTasks.
    ''' </summary>
    Public Property tmrPeriodicTasksInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrPeriodicTasksInterval = tmrPeriodicTasks.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrPeriodicTasks.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrProcessCmds.
    ''' </summary>
    Public Property tmrProcessCmdsEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrProcessCmdsEnabled = tmrProcessCmds.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            tmrProcessCmds.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrProcessCmds.
    ''' </summary>
    Public Property tmrProcessCmdsInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrProcessCmdsInterval = tmrProcessCmds.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrProcessCmds.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrProcessSymbol.
    ''' </summary>
    Public Property tmrProcessSymbolEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrProcessSymbolEnabled = tmrProcessSymbol.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            tmrProcessSymbol.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrProcessSymbol.
    ''' </summary>
    Public Property tmrProcessSymbolInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrProcessSymbolInterval = tmrProcessSymbol.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrProcessSymbol.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrSimulationMode.
    ''' </summary>
    Public Property tmrSimulationModeEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrSimulationModeEnabled = tmrSimulationMode.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            tmrSimulationMode.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrSimulationMode.
    ''' </summary>
    Public Property tmrSimulationModeInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrSimulationModeInterval = tmrSimulationMode.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrSimulationMode.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrTesting.
    ''' </summary>
    Public Property tmrTestingEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrTestingEnabled = tmrTesting.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            tmrTesting.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrTesting.
    ''' </summary>
    Public Property tmrTestingInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrTestingInterval = tmrTesting.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrTesting.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Treats tmrTesting's Tag object as an Integer slot that callers can set and read back
    ''' alongside the timer's other settings.
    ''' </summary>
    Public Property tmrTestingTag() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' CInt converts whatever object Tag holds. Nothing becomes 0 and a boxed 7 or the
                ' string "7" becomes 7. A non-numeric string raises InvalidCastException, which is
                ' caught and logged only if the filter accepts it.
                tmrTestingTag = CInt(tmrTesting.Tag)
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nTag As Integer)
            ' The Integer is boxed into Tag, so the getter's CInt always succeeds on values
            ' written through this setter.
            tmrTesting.Tag = nTag
        End Set
    End Property

    ''' <summary>
    ''' Running state of tmrTestVisibleDelay.
    ''' </summary>
    Public Property tmrTestVisibleDelayEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrTestVisibleDelayEnabled = tmrTestVisibleDelay.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            tmrTestVisibleDelay.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Tick period of tmrTestVisibleDelay.
    ''' </summary>
    Public Property tmrTestVisibleDelayInterval() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                tmrTestVisibleDelayInterval = tmrTestVisibleDelay.Interval
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal nInterval As Integer)
            tmrTestVisibleDelay.Interval = nInterval
        End Set
    End Property

    ''' <summary>
    ''' Enabled state of the mnuFile menu item.
    ''' </summary>
    Public Property mnuFileEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                mnuFileEnabled = mnuFile.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            mnuFile.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' The public name is singular, but the property reads and writes the field mnuWindows.
    ''' </summary>
    Public Property mnuWindowEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                mnuWindowEnabled = mnuWindows.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            mnuWindows.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Enabled state of the mnuMode menu item.
    ''' </summary>
    Public Property mnuModeEnabled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                mnuModeEnabled = mnuMode.Enabled
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bEnabled As Boolean)
            mnuMode.Enabled = bEnabled
        End Set
    End Property

    ''' <summary>
    ''' Unlike the menu properties above, this one controls Visible rather than Enabled, so it shows
    ''' or hides mnuTest entirely.
    ''' </summary>
    Public Property mnuTestVisible() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                mnuTestVisible = mnuTest.Visible
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bVisible As Boolean)
            mnuTest.Visible = bVisible
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides mnuDebug.
    ''' </summary>
    Public Property mnuDebugVisible() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                mnuDebugVisible = mnuDebug.Visible
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bVisible As Boolean)
            mnuDebug.Visible = bVisible
        End Set
    End Property

    ''' <summary>
    ''' Shows or hides mnuStrategyFinder.
    ''' </summary>
    Public Property mnuStrategyFinderVisible() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                mnuStrategyFinderVisible = mnuStrategyFinder.Visible
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bVisible As Boolean)
            mnuStrategyFinder.Visible = bVisible
        End Set
    End Property

    ''' <summary>
    ''' Height of sbStatus in pixels, widened to Single. It returns 0 if the read failed and was
    ''' logged.
    ''' </summary>
    Public ReadOnly Property SBHeight() As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SBHeight = sbStatus.Height
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Top edge of sbStatus, measured from the top of its container's client area rather than the
    ''' screen.
    ''' </summary>
    Public ReadOnly Property SBTop() As Single
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SBTop = sbStatus.Top
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

End Class
