Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports C1.Win.C1TrueDBGrid
Imports ObroVia
Imports OTEditor2009
Imports RalviVio.frmReportSetup
Imports BradaTia
Imports OTVotingEngineResource2009

Partial Friend Class frmStrategyMain
    Inherits frmBase

#Region "Methods"

    ''' --------------------------------------------------------------------------------
    ''' <summary> Initialize the font and translate text. 
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Protected Overrides Sub InitializeNSComponents()
        Dim fnt As Font

        With Me
            ' Each block is sized from its paired label.
            .ctlBlockSystemTesting.SetControlSize(lblctlBlockSystemTesting)
            .ctlBlockARM2R2.SetControlSize(lblctlBlockARM2R2)
            .ctlBlockARM2R3.SetControlSize(lblctlBlockARM2R3)
            .ctlBlockConfirmation.SetControlSize(lblctlBlockConfirmation)
            .ctlBlockVoting.SetControlSize(lblctlBlockVoting)

            ctlBlockFilters.SetControlSize(lblctlBlockFilters)
            ctlBlockGASignals.SetControlSize(lblctlBlockGASignals)
            ctlBlockPerformance.SetControlSize(lblctlBlockPerformance)
            ctlBlockOrders.SetControlSize(lblctlBlockOrders)
            ctlBlockScoring.SetControlSize(lblctlBlockScoring)
            ctlBlockTradePlans.SetControlSize(lblctlBlockTradePlans)
            ctlBlockFulcrum.SetControlSize(lblctlBlockFulcrum)
            ctlBlockNSP31.SetControlSize(lblctlBlockNSP31)
            ctlBlockNSP33.SetControlSize(lblctlBlockNSP33)
            ctlBlockNSP35.SetControlSize(lblctlBlockNSP35)

            ctlBlockConsensus.SetControlSize(lblctlBlockConsensus)

            .ctlBlockSystemTesting.Text = TL("Systems")
            .ctlBlockARM2R2.Text = TL("ARM2 R2")
            .ctlBlockARM2R3.Text = TL("ARM2 R3")
            .ctlBlockConfirmation.Text = TL("Confirm")
            .ctlBlockVoting.Text = TL("Vote")

            ctlBlockFilters.Text = TL("Filter")
            ctlBlockGASignals.Text = TL("GA Signals")
            ctlBlockPerformance.Text = TL("Performance")
            ctlBlockOrders.Text = TL("Orders")
            ctlBlockScoring.Text = TL("NN Score")
            ctlBlockTradePlans.Text = TL("Trade Plans")
            ctlBlockFulcrum.Text = TL("Fulcrum")
            ctlBlockNSP31.Text = TL("NSP-31")
            ctlBlockNSP33.Text = TL("NSP-33")
            ctlBlockNSP35.Text = TL("NSP-35")

            ctlBlockConsensus.Text = TL("Consensus")

            'Set the control backcolors to white
            .ctlBlockSystemTesting.BackColor = Color.White
            .ctlBlockARM2R2.BackColor = Color.White
            .ctlBlockARM2R3.BackColor = Color.White
            .ctlBlockConfirmation.BackColor = Color.White
            .ctlBlockVoting.BackColor = Color.White

            ctlBlockFilters.BackColor = Color.White
            ctlBlockGASignals.BackColor = Color.White
            ctlBlockPerformance.BackColor = Color.White
            ctlBlockOrders.BackColor = Color.White
            ctlBlockScoring.BackColor = Color.White
            ctlBlockTradePlans.BackColor = Color.White
            ctlBlockFulcrum.BackColor = Color.White
            ctlBlockNSP31.BackColor = Color.White
            ctlBlockNSP33.BackColor = Color.White
            ctlBlockNSP35.BackColor = Color.White

            ctlBlockConsensus.BackColor = Color.White

            'Set the control fonts
            fnt = New Font(.ctlBlockSystemTesting.Font, .ctlBlockSystemTesting.Font.Style Or FontStyle.Bold)
            .ctlBlockSystemTesting.Font = fnt
            .ctlBlockARM2R2.Font = fnt
            .ctlBlockARM2R3.Font = fnt
            .ctlBlockConfirmation.Font = fnt
            .ctlBlockVoting.Font = fnt

            ctlBlockFilters.Font = fnt
            ctlBlockGASignals.Font = fnt
            ctlBlockPerformance.Font = fnt
            ctlBlockOrders.Font = fnt
            ctlBlockScoring.Font = fnt
            ctlBlockTradePlans.Font = fnt
            ctlBlockFulcrum.Font = fnt
            ctlBlockNSP31.Font = fnt
            ctlBlockNSP33.Font = fnt
            ctlBlockNSP35.Font = fnt

            ctlBlockConsensus.Font = fnt
        End With
    End Sub

    ''' --------------------------------------------------------------------------------
    ''' <summary> Translate the form's static text, but not the superclass' controls text
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Protected Overrides Sub TranslateForm()
        ' The OK button reads "Close" whenever mdelAddParam is set.
        If mdelAddParam Is Nothing Then
            cmdOK.Text = TL("&OK")
        Else
            cmdOK.Text = TL("&Close")
        End If

        cmdSaveAs.Text = TL("&Save As")
        cmdCancel.Text = TL("&Cancel")
        cmdReports.Text = TL("&Reports")
        cmdZoomIn.Text = TL("Zoom I&n")
        cmdZoomOut.Text = TL("Zoom Ou&t")

        ToolTip1.SetToolTip(cmdOK, TL("Accept the changes."))
        ToolTip1.SetToolTip(cmdSaveAs, TL("Save the strategy under a new name."))
        ToolTip1.SetToolTip(cmdCancel, TL("Cancel any changes made."))
        ToolTip1.SetToolTip(cmdZoomIn, TL("Zoom-in on the blocks."))
        ToolTip1.SetToolTip(cmdZoomOut, TL("Zoom-out on the blocks."))
        ToolTip1.SetToolTip(cmdReports, TL("Performance report for current strategy."))

        ToolTip1.SetToolTip(optTimeframeAll, TL("Enable this strategy for all timeframes."))
        ToolTip1.SetToolTip(optTimeFrameCustom, TL("Enable this strategy for specified timeframes only."))

    End Sub
    Private Sub frmStrategyMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim strError As String = String.Empty

        Try
            'Read the drag cursor
            Dim oInputStream As IO.Stream
            Dim assembly As VotingEngineResource = New VotingEngineResource()
            oInputStream =
                assembly.GetType().Assembly.GetManifestResourceStream(DRAG_CURSOR_PATH)
            ' The stream is closed only after the cursor has been built from it.
            ' GetManifestResourceStream returns Nothing if DRAG_CURSOR_PATH is not an embedded
            ' resource name.
            moDragCursor = New Cursor(oInputStream)
            oInputStream.Close()

            'No zoom in while we're still zoomed to the min. 
            cmdZoomIn.Enabled = False
            ' The zoom-in and zoom-out counts always add up to 5, and each step moves one unit
            ' between them. Starting at in = 5 and out = 0 means the chart opens at its
            ' largest zoom level.
            mnZoomInCount = 5
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    Private Sub frmStrategyMain_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Click
        Dim strError As String = String.Empty

        Try
            'Deselect all blocks
            If Len(msBlockID) > 0 Then
                msBlockID = ""
                pnlFlowChart.Invalidate()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Deselects all blocks when anywhere else is clicked'
    'Inputs  : Click event '
    'Outputs : N/A
    Private Sub pnlFlowChart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pnlFlowChart.Click
        Dim strError As String = String.Empty

        Try
            'Deselect all blocks
            If Len(msBlockID) > 0 Then
                msBlockID = ""
                pnlFlowChart.Invalidate()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Deselects all blocks when anywhere else is clicked
    'Inputs  : Click event
    'Outputs : N/A
    Private Sub fraBlocks_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles fraBlocks.Click
        Dim strError As String = String.Empty

        Try
            'Deselect all blocks
            If Len(msBlockID) > 0 Then
                msBlockID = ""
                pnlFlowChart.Invalidate()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Handles the Main form's closing event. 
    ' This also covers the closing of its child forms.
    'Inputs  : e.Cancel indicates that the user pressed escape or clicked the X on the form. 
    'Outputs : e.Cancel is set to true when the user wants to continue working in the form. 
    Private Sub frmStrategyMain_Closing(ByVal eventSender As Object, ByVal eventArgs As CancelEventArgs) Handles MyBase.Closing
        Dim blnChanged As Boolean = True
        Dim strError As String = String.Empty
        Dim blnDirty As Boolean
        Dim blnSave As Boolean
        Dim nResult As MsgBoxResult

        Try
            'Don't allow closing while saving.  Also prevent reentering this code by handling drops, etc.
            If Not mbEditMode Then Exit Sub

            ' Only Cancel asks about unsaved changes and only OK saves without asking; any
            ' other DialogResult closes with neither a prompt nor a save.
            If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                ' A single dirty strategy is enough to count the whole form as changed;
                ' blnChanged is never cleared, so each hit sets blnDirty to True.
                Dim strategies As SortedList = moTree.GetStrategies
                For Each strategy As CStrategyBlockBase In strategies.Values
                    If strategy.Dirty Then
                        blnDirty = blnDirty Or blnChanged
                    End If
                Next

                ' The tree is also checked against the copy kept in moTreeOriginal, so
                ' flowchart edits count as changes even when no strategy reports itself dirty.
                If moTree.CompareTo(moTreeOriginal) Then
                    blnDirty = blnDirty Or blnChanged
                End If

                'blnDirty will be true if the cancel button was clicked and there are changes. 
                If blnDirty Then
                    nResult =
                        MsgBox(TL("Would you like to save the changes?"), _
                            MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, TL("Save Strategy Changes"))

                    ' Cancel in the prompt keeps the form open; No falls through with blnSave
                    ' still False, so the form closes without saving.
                    If nResult = MsgBoxResult.Cancel Then
                        eventArgs.Cancel = True
                        Exit Sub
                    Else
                        If nResult = MsgBoxResult.Yes Then
                            blnSave = True
                        End If
                    End If
                End If
            ElseIf Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
                blnSave = True
            End If

            'Save the strategy if the blnSave flag is set.
            If blnSave Then
                ' SaveChanges decides the final result: Cancel keeps the form open, Yes
                ' reports OK to the caller, and anything else reports Cancel even when the
                ' user had pressed OK.
                nResult = SaveChanges()
                If nResult = MsgBoxResult.Cancel Then
                    eventArgs.Cancel = True

                ElseIf nResult = MsgBoxResult.Yes Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)

        End Try
    End Sub


    'Purpose : Unset all values when the form has been closed.
    'Outputs : N/A
    Private Sub frmStrategyMain_Closed(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Dim strError As String = String.Empty

        Try
            'Release form memory
            Terminate()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Accepts the changes and closes the form. Saving is handled when the form closes.
    'Inputs  : N/A
    'Outputs : N/A
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim strError As String = String.Empty

        Try
            ' DialogResult must be set before Close, because the closing handler reads it to
            ' choose between saving and prompting. Close is still called so the form also
            ' closes when shown modelessly.
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : The close/escape button is pressed. The form is closed and the closing
    '          handler asks the user whether to save any changes.
    'Inputs  : N/A
    'Outputs : N/A
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Dim strError As String = String.Empty

        Try
            'Pressing the escape key is equivalent to clicking the x button in terms of
            'closing concerns. Accordingly. This form has handle exit functionality
            'so we will use that in place of this button click code right now

            'this would close the form, which flows to frmStrategyMain_Closing which wil handle saving if necessary.
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Prompt for a new strategy name and save this form's strategy as a copy. 
    Private Sub cmdSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSaveAs.Click
        Dim strError As String = String.Empty
        Dim nResult As MsgBoxResult
        Dim strStrategyPath As String
        Dim strStrategyName As String

        Try
            Dim sValidationResult As String = ValidateStrategy()

            If Len(sValidationResult) > 0 Then
                nResult =
                    MsgBox(
                        sValidationResult & vbCrLf & vbCrLf & TL("Would you like to save anyway?"),
                        MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, TL("Invalid Strategy"))
                ' Both No and Cancel abandon Save As without changing anything.
                If Not nResult = MsgBoxResult.Yes Then Exit Sub
            End If

            ' When GetNewPath returns False, nothing changes and the form stays open.
            If CStrategyManager.GetNewPath(msStrategyName, ALLSTRATEGIES, strStrategyPath, strStrategyName) Then
                ' The new path and name must be set before Close, so the closing handler's OK
                ' branch saves the copy under the new name.
                msStrategyPath = strStrategyPath
                msStrategyName = strStrategyName

                'Save the chart values
                SaveTimeframes()

                'This this form should close with the click of the OK button.

                DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose: All or Custom is checked. When "All" is checked the grid is disabled 
    'Inputs  : 
    '  eventSender - Option button which is clicked
    'Outputs : N/A
    Private Sub optTimeframeAll_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optTimeframeAll.CheckedChanged
        Dim strError As String = String.Empty

        Try
            'Enable the timeframe grid only when custom timeframes are selected.
            tdbTimeframes.Enabled = optTimeFrameCustom.Checked
            If optTimeFrameCustom.Checked Then
                tdbTimeframes.SetDataBinding(mdtTimeFrames, "", True)
                ' ResetForeColor undoes the GrayText heading set when the grid was disabled.
                tdbTimeframes.Splits(0).HeadingStyle.ResetForeColor()
            Else
                ' When making the grid disabled, remove the databinding so that all the records are
                ' displayed as "checked". When reenabling the grid, restore the databinding.
                tdbTimeframes.SetDataBinding(Nothing, "", True)
                tdbTimeframes.Splits(0).HeadingStyle.ForeColor = SystemColors.GrayText

            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose: Zoom In on the blocks .
    Private Sub cmdZoomIn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdZoomIn.Click
        Dim strError As String = String.Empty
        Try

            'Increment the zoom in count
            mnZoomInCount = mnZoomInCount + 1

            'Decrement the zoom out count if it was greater than zero
            If mnZoomOutCount > 0 Then
                mnZoomOutCount = mnZoomOutCount - 1
            End If

            ' Each step scales every layout size by 1.1, which cancels the 0.9090909 (about
            ' 1/1.1) used by zoom out. A block 100 high goes to about 90.9 on zoom out and
            ' back to about 100 on zoom in.
            If mnZoomInCount <= 5 Then
                mnCurrentBlockHeight = mnCurrentBlockHeight * 1.1F
                mnCurrentBlockWidth = mnCurrentBlockWidth * 1.1F
                mnSpacingX = mnSpacingX * 1.1F
                mnSpacingY = mnSpacingY * 1.1F
                mnVerticalLineOffSet = mnVerticalLineOffSet * 1.1F
                mnLineSpacingX = mnLineSpacingX * 1.1F
                mnLineSpacingY = mnLineSpacingY * 1.1F
                mnArrowSize = mnArrowSize * 1.1F
                ' The font size is 5 + 0.5 × the zoom-in count, so in = 3 gives 6.5. This
                ' matches the zoom-out table for the same level (out = 2 gives 6.5).
                Select Case mnZoomInCount
                    Case 1
                        mfFontSize = 5.5
                    Case 2
                        mfFontSize = 6
                    Case 3
                        mfFontSize = 6.5
                    Case 4
                        mfFontSize = 7
                    Case 5
                        mfFontSize = 7.5
                End Select

                'Unselect any block
                msBlockID = ""
                'ReInitialize Blocks
                ReInitialize("")
                cmdZoomOut.Enabled = True
            End If

            ' The count is clamped at 5 and the button disabled, so the count cannot drift
            ' past the range the font table covers.
            If mnZoomInCount >= 5 Then
                mnZoomInCount = 5
                cmdZoomIn.Enabled = False
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose: Zoom Out the blocks .
    Private Sub cmdZoomOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdZoomOut.Click
        ' This is about 1/1.1, so a zoom out followed by a zoom in returns the sizes to within
        ' rounding of where they started.
        Const ZOOM_OUT_RATIO As Single = 0.9090909F
        Dim strError As String = String.Empty

        Try

            'Increment the zoom out count
            mnZoomOutCount = mnZoomOutCount + 1

            'Decrement the zoom in count if it was greater than zero
            If mnZoomInCount > 0 Then
                mnZoomInCount = mnZoomInCount - 1
            End If

            If mnZoomOutCount <= 5 Then
                mnCurrentBlockHeight = mnCurrentBlockHeight * ZOOM_OUT_RATIO
                mnCurrentBlockWidth = mnCurrentBlockWidth * ZOOM_OUT_RATIO
                mnSpacingX = mnSpacingX * ZOOM_OUT_RATIO
                mnSpacingY = mnSpacingY * ZOOM_OUT_RATIO
                mnVerticalLineOffSet = mnVerticalLineOffSet * ZOOM_OUT_RATIO
                mnLineSpacingX = mnLineSpacingX * ZOOM_OUT_RATIO
                mnLineSpacingY = mnLineSpacingY * ZOOM_OUT_RATIO
                mnArrowSize = mnArrowSize * ZOOM_OUT_RATIO
                ' The font size is 7.5 - 0.5 × the zoom-out count. Because in + out = 5, this
                ' gives the same size as the zoom-in table at each level.
                Select Case mnZoomOutCount
                    Case 1
                        mfFontSize = 7
                    Case 2
                        mfFontSize = 6.5
                    Case 3
                        mfFontSize = 6
                    Case 4
                        mfFontSize = 5.5
                    Case 5
                        mfFontSize = 5
                End Select

                'Unselect any block
                msBlockID = ""
                'ReInitialize Blocks
                ReInitialize("")
                cmdZoomIn.Enabled = True
            End If

            ' As with zoom in, the count is clamped at 5 and the button disabled once the
            ' smallest level (font 5) is reached.
            If mnZoomOutCount >= 5 Then
                mnZoomOutCount = 5
                cmdZoomOut.Enabled = False
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Shows the reports for the current strategy 
    Private Sub cmdReports_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReports.Click
        Dim strError As String = String.Empty
        Dim sAnalyzeSettings As TypeAnalyzeSettings

        Try
            Dim oFrmReportSetup As New RalviVio.frmReportSetup
            Dim nIndex As Integer
            Dim aperiodicities() As enuPeriodicity
            Dim acompressions() As Short
            Dim astrStrategyNames(0) As String

            ' Both arrays are sized to the timeframe count. An empty collection gives
            ' zero-length arrays rather than an error.
            ReDim aperiodicities(mcolAllTimeFrames.Count - 1)
            ReDim acompressions(mcolAllTimeFrames.Count - 1)

            ' The report covers only this form's strategy, under its current name, which may
            ' have been set by Save As.
            astrStrategyNames(0) = msStrategyName

            ' nIndex starts at 0, and both arrays are filled in the same order as
            ' mcolAllTimeFrames.Values, so each periodicity and compression share an index.
            For Each period As CPeriod In mcolAllTimeFrames.Values
                aperiodicities(nIndex) = period.Periodicity
                acompressions(nIndex) = period.Compression
                nIndex += 1
            Next

            oFrmReportSetup.Initialize(msProfilePath, msProfileName, astrStrategyNames, aperiodicities, _
                                       acompressions, sAnalyzeSettings)

            oFrmReportSetup.ShowDialog()
            oFrmReportSetup.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

    'Purpose : Displays a context menu for the strategy flow chart
    'Inputs  : Form-related information and the mouse location
    'Outputs : N/A
#End Region

#Region "Event Handlers"

    Private Sub pnlFlowChart_MouseUp(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles pnlFlowChart.MouseUp
        Dim strError As String = String.Empty

        Try
            'If the right mouse button was pushed and the current mode is edit mode
            If eventArgs.Button = MouseButtons.Right AndAlso mbEditMode AndAlso goSecurity.AuthorizedEditFlowchart() Then
                ContextMenuSDK.Show(pnlFlowChart, eventArgs.Location)
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strError, True)
        End Try
    End Sub

#End Region

End Class
