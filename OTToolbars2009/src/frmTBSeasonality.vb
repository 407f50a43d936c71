' A toolbar form with one command, shown as a small icon button or a wide icon-and-text button
' depending on the toolbar's size and orientation. InitTBControls registers each button's layout
' with moToolBar, and SyncMenuEnabled keeps both buttons enabled or disabled together. A click on
' either button calls goToolbarExecute.SeasonalityDisplay and then HideFocus, with errors passed
' through the native-exception filter to LogError.
Imports ObroVia
Friend Class frmTBSeasonality
    Inherits frmTBBase
		
    ''' <summary>
    ''' Shared and returned by TBName, so every instance reports the same name.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Seasonality"
		
    Public Overrides ReadOnly Property TBName() As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property
		
    Public Overrides Sub InitTBControls()
			
        MakeTransparent(cmdSeasonalitySmall, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
        MakeTransparent(cmdSeasonalityLarge, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
			
        ' Only the horizontal icon-and-text layout uses the wide button (7.5 by 2 in these calls).
        ' The other three layouts place the small 2 by 2 button at the origin.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdSeasonalitySmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdSeasonalitySmall, 0, 0, 2, 2)
			
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdSeasonalityLarge, 0, 0, 7.5!, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdSeasonalitySmall, 0, 0, 2, 2)
			
        ' Passes enuMode.DATA and the "RTB" string to moToolBar.Allow.
        moToolBar.Allow(enuMode.DATA, "RTB")
			
    End Sub
		
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdSeasonalitySmall.Enabled = bEnabled
        cmdSeasonalityLarge.Enabled = bEnabled
    End Sub
		
    Public Overrides Sub ResizeTB()
    End Sub
		
    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub
		
    Public Overrides Sub ModeChange(ByVal nMode As ObroVia.enuMode)
    End Sub
		
    Protected Overrides Sub TranslateForm()
        ' Both buttons receive the same TL result as their Tag.
        cmdSeasonalityLarge.Tag = TL("Show the Seasonality Tool.")
        cmdSeasonalitySmall.Tag = TL("Show the Seasonality Tool.")
    End Sub
		
    Private Sub cmdSeasonalitySmall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeasonalitySmall.Click
        Dim sProcName As String = String.Empty
		
        Try 'ErrExit
			
            ' If SeasonalityDisplay throws, HideFocus is skipped. The Catch runs only when
            ' FilterNativeException returns True for the exception pointers and sProcName;
            ' otherwise the exception leaves this handler.
            goToolbarExecute.SeasonalityDisplay()
			
            HideFocus()
			
ErrExit: ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Exit Sub
			
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            ' Whatever sProcName holds after the filter is appended below the managed stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
		
    Private Sub cmdSeasonalityLarge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeasonalityLarge.Click
        Dim sProcName As String = String.Empty
		
        Try 'ErrExit
			
            ' Same path as the small button's click, so both sizes behave identically.
            goToolbarExecute.SeasonalityDisplay()
			
            HideFocus()
			
ErrExit: ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Exit Sub
			
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sProcName, True)
        End Try
    End Sub
End Class
