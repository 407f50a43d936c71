' A toolbar form that captures the screen, either a whole window or a region, with each mode
' offered as a small or a wide button. A click configures the single CWindowsHook (Handled,
' Region, Capture with this form's top-level window handle) and installs it, and window mode also
' calls BeforeClipRegion and CreateBrush. The button's MouseUp then sets the hook's cursor, and
' the hook's mouse events come back to this form through handlers added in the constructor.
' ReArrangeRect turns the two tracked points mPrevPt and mCurPt into a rectangle with a
' non-negative size.
Option Strict Off
Option Explicit On

Imports ObroVia
Partial Friend Class frmTBSnapShot
    Inherits frmTBBase
		
    Friend Shared TOOLBARNAME As String = "ScreenShot"
    Const INI_SECT_SCREENCAPTURE As String = "Screen Capture"
    Const INI_ITEM_IMGTOOMNINET As String = "Image to Omninet"
    ''' <summary>
    ''' Created in the constructor before InitializeComponent and reused by both capture modes.
    ''' </summary>
    Dim WithEvents moWindowsHook As OTWindowsHook2009.CWindowsHook
    ''' <summary>
    ''' True for region capture and False for window capture. It is copied to the hook's Region
    ''' before Install.
    ''' </summary>
    Dim mbRegion As Boolean
    Dim moImage As System.Drawing.Image
    Dim mbImageCaptured As Boolean
    ''' <summary>
    ''' Two corners of a drag. ReArrangeRect accepts them in either order.
    ''' </summary>
    Dim mPrevPt As System.Drawing.Point
    Dim mCurPt As System.Drawing.Point
    Dim mtRect As Rectangle
    Public Sub New()
        MyBase.New()
		
        moWindowsHook = New OTWindowsHook2009.CWindowsHook
		
        InitializeComponent()
		
        ' Attached once per form with AddHandler, after the hook object exists.
        AddHandler moWindowsHook.MouseUp, AddressOf moWindowsHook_MouseUp
        AddHandler moWindowsHook.MouseMove, AddressOf moWindowsHook_MouseMove
        AddHandler moWindowsHook.MouseDown, AddressOf moWindowsHook_MouseDown
    End Sub
		
    Public Overrides ReadOnly Property TBName() As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property
		
    Public Overrides Sub InitTBControls()
        MakeTransparent(cmdCaptureWindowSmall, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
        MakeTransparent(cmdCaptureWindowLarge, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
        MakeTransparent(cmdCaptureRegionSmall, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
        MakeTransparent(cmdCaptureRegionLarge, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
			
			
        ' In these calls the last four numbers act as left, top, width and height. The region
        ' button starts at 2, the window button's width, so the pair sits side by side
        ' horizontally and stacks at 0,2 when vertical.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdCaptureWindowSmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdCaptureRegionSmall, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdCaptureWindowSmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdCaptureRegionSmall, 0, 2, 2, 2)
			
        ' The vertical icon-and-text layout reuses the small buttons. Only the horizontal layout
        ' uses the wide 6.25 buttons, with the second one starting at 6.25.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdCaptureWindowSmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdCaptureRegionSmall, 0, 2, 2, 2)
			
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdCaptureWindowLarge, 0, 0, 6.25!, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdCaptureRegionLarge, 6.25!, 0, 6.25!, 2)
		
        moToolBar.Allow(enuMode.DATA, "RTB")
    End Sub
		
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdCaptureWindowSmall.Enabled = bEnabled
        cmdCaptureWindowLarge.Enabled = bEnabled
        cmdCaptureRegionSmall.Enabled = bEnabled
        cmdCaptureRegionLarge.Enabled = bEnabled
    End Sub
		
    Public Overrides Sub ResizeTB()
    End Sub
		
    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub
		
    Public Overrides Sub ModeChange(ByVal nMode As ObroVia.enuMode)
    End Sub
		
    Protected Overrides Sub TranslateForm()
			
        cmdCaptureWindowSmall.Tag = TL("Take a screen capture of a complete window.")
        cmdCaptureWindowLarge.Tag = TL("Take a screen capture of a complete window.")
        cmdCaptureRegionSmall.Tag = TL("Take a screen capture of a region.")
        cmdCaptureRegionLarge.Tag = TL("Take a screen capture of a region.")
			
    End Sub
		
    Private Sub cmdCaptureWindow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCaptureWindowSmall.Click, cmdCaptureWindowLarge.Click
			
        Dim sProcName As String = String.Empty
		
        ' On error HideFocus is skipped. The Catch runs only when FilterNativeException returns
        ' True, and sProcName then goes into the logged text; otherwise the exception propagates.
        Try 'ErrExit
			
            ' Both flags are reset first, so each click starts with mbImageCaptured False.
            mbRegion = False
            mbImageCaptured = False
			
            moWindowsHook.Handled = True
            moWindowsHook.Region = mbRegion
            ' Capture receives the top-level window handle as a 32-bit integer, while
            ' BeforeClipRegion below takes the IntPtr itself.
            moWindowsHook.Capture(Me.TopLevelControl.Handle.ToInt32)
            moWindowsHook.Install()
            mbImageCaptured = False
            ' Only window mode calls BeforeClipRegion and CreateBrush, and it does so after
            ' Install. Region mode stops at Install.
            moWindowsHook.BeforeClipRegion(Me.TopLevelControl.Handle)
            moWindowsHook.CreateBrush()
			
            HideFocus()
ErrExit: ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Exit Sub
			
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
    ''' <summary>
    ''' WinForms raises a button's Click before its MouseUp, so the click handler has already
    ''' installed the hook when this switches it to SetTargetCur.
    ''' </summary>
    Private Sub cmdCaptureWindow_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCaptureWindowSmall.MouseUp, cmdCaptureWindowLarge.MouseUp
			
        Dim sProcName As String = String.Empty
		
        Try 'ErrExit
            moWindowsHook.SetTargetCur()
ErrExit: ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Exit Sub
			
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
    Private Sub cmdCaptureRegion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCaptureRegionSmall.Click, cmdCaptureRegionLarge.Click
        Dim sProcName As String = String.Empty
		
        Try 'ErrExit
		
            ' Same setup as window capture, but Region is True.
            mbRegion = True
            mbImageCaptured = False
			
            moWindowsHook.Handled = True
            moWindowsHook.Region = mbRegion
            moWindowsHook.Capture(Me.TopLevelControl.Handle.ToInt32)
            moWindowsHook.Install()
            HideFocus()
ErrExit: ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Exit Sub
			
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
    ''' <summary>
    ''' Region counterpart of the window MouseUp. It runs in the same order but calls SetCrossCur.
    ''' </summary>
    Private Sub cmdCaptureRegion_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCaptureRegionSmall.MouseUp, cmdCaptureRegionLarge.MouseUp
			
        Dim sProcName As String = String.Empty
		
        Try 'ErrExit
            moWindowsHook.SetCrossCur()
ErrExit: ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Exit Sub
			
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
    ''' <summary>
    ''' Normalizes the drag corners so that X,Y is the top-left and the size is never negative.
    ''' Example: mPrevPt (50,80) and mCurPt (10,30) give X 10, Y 30, Width 40 and Height 50. Equal
    ''' coordinates give a zero width or height.
    ''' </summary>
    Private Function ReArrangeRect() As Rectangle
        ReArrangeRect = New Rectangle(0, 0, 0, 0)
        ' On a tie the Else branch takes mCurPt, which holds the same value.
        If mPrevPt.X < mCurPt.X Then
            ReArrangeRect.X = mPrevPt.X
        Else
            ReArrangeRect.X = mCurPt.X
        End If
        If mPrevPt.Y < mCurPt.Y Then
            ReArrangeRect.Y = mPrevPt.Y
        Else
            ReArrangeRect.Y = mCurPt.Y
        End If
        ReArrangeRect.Width = System.Math.Abs(mCurPt.X - mPrevPt.X)
        ReArrangeRect.Height = System.Math.Abs(mCurPt.Y - mPrevPt.Y)
    End Function
End Class
