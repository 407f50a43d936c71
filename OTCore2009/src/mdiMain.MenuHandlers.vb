' Handles the main MDI window's menu commands: switching between automatic and simulation mode,
' the Tools items, arranging and closing child windows, and the Help items that open compiled help
' files, manuals and web pages. Most handlers pass the request straight to the shared process
' callback object goOTProcessCallback, or to the form's own Tile routine. They read shared global
' state such as goProfile, goSecurity and goDataServer. Every handler wraps its body in the same
' Try block, whose Catch filter captures native exception details before the stack unwinds, so a
' failing command is logged when the filter accepts it. The Tools menu's Click handler
' recalculates whether the real-time item is enabled, and the real-time item's own handler acts on
' the same two states.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Data.Common
Imports ObroVia
Imports ObroVia.modOTError
Imports OTProcess2009.modMain
Imports BradaTia
Imports OTVBA2009.modVBAMain

Partial Public Class mdiMain
    Inherits Form
    Implements IOTProcessStatus

    ''' <summary>
    ''' Any running process is cancelled before the callback is asked to change mode, so the mode
    ''' request is issued only after the current work has been stopped. The third argument passes
    ''' the ScanNLL processing requirement along with the mode change.
    ''' </summary>
    Private Sub mnuModeAuto_Click(sender As Object, e As EventArgs) Handles mnuModeAuto.Click
        Const FUNC_NAME As String = "mnuModeAuto_Click"

        Dim sNativeStack As String = String.Empty

        Try
            CancelProcess()
            goOTProcessCallback.CmdRequest(enuCommandId.SetMode, enuMode.eAuto, enuProcessRequire.ScanNLL)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' The When filter runs before the stack unwinds, which is why
            ' Marshal.GetExceptionPointers can still reach the native exception record. The filter
            ' receives sNativeStack, whose text is appended after the managed stack trace. If the
            ' filter returns False, this Catch is skipped and the exception continues up the call
            ' chain. Inside the Catch, VB has already loaded Err from ex, so Err.Number and
            ' Err.Description describe the same exception.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuModeSimulation_Click(sender As Object, e As EventArgs) Handles mnuModeSimulation.Click
        Const FUNC_NAME As String = "mnuModeSimulation_Click"

        Dim sNativeStack As String = String.Empty

        Try
            CancelProcess()

            ' This is the same sequence as the automatic-mode handler, differing only in the mode
            ' value it requests.
            goOTProcessCallback.CmdRequest(enuCommandId.SetMode, enuMode.eSim, enuProcessRequire.ScanNLL)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the top-level Tools item opens its drop-down, so the real-time item's state is
    ''' recalculated each time, before the user can pick it.
    ''' </summary>
    Private Sub mnuTools_Click(sender As Object, e As EventArgs) Handles mnuTools.Click
        Const FUNC_NAME As String = "mnuTools_Click"

        Dim sNativeStack As String = String.Empty
        Dim bRealtimeProfile As Boolean

        Try
            ' With no profile loaded, bRealtimeProfile keeps its default False, which disables the
            ' real-time item below.
            If Not goProfile Is Nothing Then
                bRealtimeProfile = goProfile.ProfileMode = enuProfileMode.eRealtime
            End If
            ' The item is enabled only when the profile is real-time, the user is authorized for
            ' real-time, and the data server has either not started real-time or is paused.
            ' Example: with a real-time profile, authorized, RTInitialized True and Paused False,
            ' this gives True And (False Or False) = False, so the item is greyed out while live
            ' data is running. VB's And and Or do not short-circuit, so goSecurity and
            ' goDataServer are read even when the profile test is False.
            Me.mnuToolsInitRealtime.Enabled = (bRealtimeProfile And goSecurity.AuthorizedRT) And (Not goDataServer.RTInitialized Or goDataServer.Paused)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub


    Private Sub mnuToolsOptions_Click(sender As Object, e As EventArgs) Handles mnuToolsOptions.Click
        Const FUNC_NAME As String = "mnuToolsOptions_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' Using disposes the modal options dialog when ShowDialog returns, including when it
            ' throws.
            Using oForm As New frmOptions
                oForm.ShowDialog()
            End Using

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuToolsInitRealtime_Click(sender As Object, e As EventArgs) Handles mnuToolsInitRealtime.Click
        Const FUNC_NAME As String = "mnuToolsInitRealtime_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' This covers the two states in which the Tools menu enables the item: when real-time
            ' was never started it begins a live startup, and when the data server is paused it
            ' resumes through PauseDone. If real-time is running and not paused, neither branch
            ' runs and the click does nothing.
            If Not goDataServer.RTInitialized Then
                goOTProcessCallback.StartupRealtime(enuRTStartup.eLive)
            ElseIf goDataServer.Paused Then
                goDataServer.PauseDone()
            End If

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuToolsImportPriorSettings_Click(sender As Object, e As EventArgs) Handles mnuToolsImportPriorSettings.Click
        Const FUNC_NAME As String = "mnuToolsImportPriorSettings_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The import itself, including any prompts, is done by the callback; this handler only
            ' forwards the request with False as its argument.
            goOTProcessCallback.ImportPriorSettings(False)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuToolsRepairDB_Click(sender As Object, e As EventArgs) Handles mnuToolsRepairDB.Click
        Const FUNC_NAME As String = "mnuToolsRepairDB_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The repair form is owned and shown by the callback, not by this window.
            goOTProcessCallback.ShowRepairForm()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuWindows_Click(sender As Object, e As EventArgs) Handles mnuWindows.Click
        Const FUNC_NAME As String = "mnuWindows_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' All four layout items are enabled unconditionally each time the Window menu is
            ' clicked, whether or not any child windows are open.
            Me.mnuWindowCascade.Enabled = True
            Me.mnuWindowTileHorizontal.Enabled = True
            Me.mnuWindowTileVertical.Enabled = True
            Me.mnuWindowArrangeAutomatically.Enabled = True
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuWindowArrangeAutomatically_Click(sender As Object, e As EventArgs) Handles mnuWindowArrangeAutomatically.Click
        Const FUNC_NAME As String = "mnuWindowArrangeAutomatically_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The lock is set to the opposite of the item's Checked value as read here, so a
            ' checked item leaves the layout unlocked. Tile is then asked to reapply the current
            ' mode held in mnTileMode rather than a new layout.
            TileLock = Not mnuWindowArrangeAutomatically.Checked
            Tile(mnTileMode, True, False)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuWindowCascade_Click(sender As Object, e As EventArgs) Handles mnuWindowCascade.Click
        Const FUNC_NAME As String = "mnuWindowCascade_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The three fixed layouts pass the same True, False flags as the automatic-arrange
            ' handler and differ only in the MdiLayout value.
            Tile(MdiLayout.Cascade, True, False)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuWindowTileHorizontal_Click(sender As Object, e As EventArgs) Handles mnuWindowTileHorizontal.Click
        Const FUNC_NAME As String = "mnuWindowTileHorizontal_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Tile(MdiLayout.TileHorizontal, True, False)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuWindowTileVertical_Click(sender As Object, e As EventArgs) Handles mnuWindowTileVertical.Click
        Const FUNC_NAME As String = "mnuWindowTileVertical_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Tile(MdiLayout.TileVertical, True, False)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuWindowCloseAll_Click(sender As Object, e As EventArgs) Handles mnuWindowCloseAll.Click
        Const FUNC_NAME As String = "mnuWindowCloseAll_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' Each child receives Close in turn. A child whose FormClosing handler cancels stays
            ' open, and the loop still moves on to the next child.
            For Each oChild As Form In Me.MdiChildren
                oChild.Close()
            Next

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpContents_Click(sender As Object, e As EventArgs) Handles mnuHelpContents.Click
        Const FUNC_NAME As String = "mnuHelpContents_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The help file is looked up in AppPath. HtmlHelp takes the owner handle as an
            ' Integer, so Handle is converted with ToInt32, and HH_DISPLAY_TOC opens the file at
            ' its table of contents.
            Dim sPath As String = AppPath & "\OmniTrader_Help.chm"
            HtmlHelp(Me.Handle.ToInt32(), sPath, HH_DISPLAY_TOC, 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpIndex_Click(sender As Object, e As EventArgs) Handles mnuHelpIndex.Click
        Const FUNC_NAME As String = "mnuHelpIndex_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Dim sPath As String = AppPath & "\OmniTrader_Help.chm"
            ' This opens the same file as Contents, on its index tab through HH_DISPLAY_INDEX.
            HtmlHelp(Me.Handle.ToInt32(), sPath, HH_DISPLAY_INDEX, 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpSearch_Click(sender As Object, e As EventArgs) Handles mnuHelpSearch.Click
        Const FUNC_NAME As String = "mnuHelpSearch_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Dim sPath As String = AppPath & "\OmniTrader_Help.chm"
            ' This opens the same file again, with the command given as a literal number rather
            ' than a named constant.
            HtmlHelp(Me.Handle.ToInt32(), sPath, 3, 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Without a Handles clause, this serves whichever menu items are attached to it at run time.
    ''' Each such item must be a ToolStripMenuItem whose Tag holds the path of the manual to open;
    ''' otherwise DirectCast throws an InvalidCastException, and the Catch below may log it.
    ''' </summary>
    Private Sub mnuHelpManualGeneric(sender As Object, e As EventArgs)
        Const FUNC_NAME As String = "mnuHelpManualGeneric"

        Dim sNativeStack As String = String.Empty

        Try
            Dim mnuItem As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            ' CStr of a missing Tag yields an empty string, in which case ShellExecute is asked to
            ' open an empty path.
            Dim sPath As String = CStr(mnuItem.Tag)

            ' The "open" verb lets Windows start the program registered for the file's type, and
            ' show command 1 is SW_SHOWNORMAL.
            Dim rc As Integer = ShellExecute(0, "open", sPath, vbNullString, vbNullString, 1)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOnlineNirvana_Click(sender As Object, e As EventArgs) Handles mnuHelpOnlineNirvana.Click
        Const FUNC_NAME As String = "mnuHelpOnlineNirvana_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' This passes the customer number, the OTWeb.ini file under the Database folder, a
            ' section name and a key. The online items below differ only in that section and key.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString(), AppPath & "\Database\OTWeb.ini", "URLs", "NirvanaHome", "")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOnlineSignalWatch_Click(sender As Object, e As EventArgs) Handles mnuHelpOnlineSignalWatch.Click
        Const FUNC_NAME As String = "mnuHelpOnlineSignalWatch_Click"

        Dim sNativeStack As String = String.Empty

        Try
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString(), AppPath & "\Database\OTWeb.ini", "URLs", "SignalWatch", "")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOnlineNirvanaClub_Click(sender As Object, e As EventArgs) Handles mnuHelpOnlineNirvanaClub.Click
        Const FUNC_NAME As String = "mnuHelpOnlineNirvanaClub_Click"

        Dim sNativeStack As String = String.Empty

        Try
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString(), AppPath & "\Database\OTWeb.ini", "URLs", "NirvanaClub", "")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOnlineTechSupport_Click(sender As Object, e As EventArgs) Handles mnuHelpOnlineTechSupport.Click
        Const FUNC_NAME As String = "mnuHelpOnlineTechSupport_Click"

        Dim sNativeStack As String = String.Empty

        Try
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString(), AppPath & "\Database\OTWeb.ini", "URLs", "Support", "")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOnlineForum_Click(sender As Object, e As EventArgs) Handles mnuHelpOnlineForum.Click
        Const FUNC_NAME As String = "mnuHelpOnlineForum_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The forum and message-center items read from the OT2009_URLs section, while the
            ' other online items use URLs.
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString(), AppPath & "\Database\OTWeb.ini", "OT2009_URLs", "Forum", "")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOnlineMessageCenter_Click(sender As Object, e As EventArgs) Handles mnuHelpOnlineMessageCenter.Click
        Const FUNC_NAME As String = "mnuHelpOnlineMessageCenter_Click"

        Dim sNativeStack As String = String.Empty

        Try
            CUtility.JumpToWeb(goSecurity.CustomerNumber.ToString(), AppPath & "\Database\OTWeb.ini", "OT2009_URLs", "MessageCenter", "")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpQuickStart_Click(sender As Object, e As EventArgs) Handles mnuHelpQuickStart.Click
        Const FUNC_NAME As String = "mnuHelpQuickStart_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' The Quick Start display is handled entirely by CQuickStart.
            CQuickStart.DisplayQuickStart()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpSystems_Click(sender As Object, e As EventArgs) Handles mnuHelpSystems.Click
        Const FUNC_NAME As String = "mnuHelpSystems_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Dim sPath As String = AppPath & "\Systems.chm"
            ' This is the same table-of-contents display as Help Contents, but on Systems.chm,
            ' which sits directly in AppPath.
            HtmlHelp(Me.Handle.ToInt32(), sPath, HH_DISPLAY_TOC, 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpOmniScan_Click(sender As Object, e As EventArgs) Handles mnuHelpOmniScan.Click
        Const FUNC_NAME As String = "mnuHelpOmniScan_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Dim sPath As String = AppPath & "\Manuals\OmniScan_Help.chm"
            ' This help file is taken from the Manuals subfolder rather than from AppPath itself.
            HtmlHelp(Me.Handle.ToInt32(), sPath, HH_DISPLAY_TOC, 0)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpWhatsNew_Click(sender As Object, e As EventArgs) Handles mnuHelpWhatsNew.Click
        Const FUNC_NAME As String = "mnuHelpWhatsNew_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Dim sWindowsPath As String = AppPath & "\OmniTrader_Help.chm"
            ' HtmlHelpTopic opens one named page inside the main help file with HH_DISPLAY_TOPIC,
            ' instead of the contents tab.
            HtmlHelpTopic(Me.Handle.ToInt32(), sWindowsPath, HH_DISPLAY_TOPIC, "HELP1Whats_New_in_this_release.htm")

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub


    Private Sub mnuHelpAbout_Click(sender As Object, e As EventArgs) Handles mnuHelpAbout.Click
        Const FUNC_NAME As String = "mnuHelpAbout_Click"

        Dim sNativeStack As String = String.Empty

        Try
            Dim oForm As frmAbout = New frmAbout()

            ' The registration screen is shown before the About form appears. The About form then
            ' receives the edition text from the callback, with False passed to Edition.
            goOTProcessCallback.ShowRegistration()
            oForm.Display(goOTProcessCallback.Edition(False))
            ' Dispose runs after Display returns, releasing the form's window resources.
            oForm.Dispose()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub mnuHelpRegistration_Click(sender As Object, e As EventArgs) Handles mnuHelpRegistration.Click
        Const FUNC_NAME As String = "mnuHelpRegistration_Click"

        Dim sNativeStack As String = String.Empty

        Try
            ' CheckSubscription runs before the registration screen is shown; the About handler
            ' calls ShowRegistration without this check.
            CheckSubscription()
            goOTProcessCallback.ShowRegistration()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub
End Class
