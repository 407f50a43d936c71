' Shows and validates the settings for the fast search optimizer in a dialog. Initialize fills the
' text boxes, option and combo boxes from the caller's values. GetValues reads them back with CInt
' and CSng, which throw on text that ValidateUI rejects, so it belongs after cmdOK_Click has set
' the OK result. Both combo boxes list the fitness types in enum order, so a list position and an
' enum value convert directly into each other. TranslateForm supplies translated captions and
' tooltips through TL.
Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTVotingEngine2009

Friend Class frmFastSearchSettings
	Inherits ObroVia.frmBase
	
	''' <summary>
	''' The dialog closes with OK only when ValidateUI(False) passes. On a failed check the user has
	''' already seen the message box, and the form stays open for correction.
	''' </summary>
	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim sMsg As String = String.Empty

        ' The When filter is evaluated before the stack unwinds, which is why
        ' Marshal.GetExceptionPointers can still describe the native fault. FilterNativeException
        ' fills sMsg with that detail, and the catch runs only when the filter returns True.
        Try
            If (ValidateUI(False) = True) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMsg, True)
        End Try
	End Sub
    ''' <summary>
    ''' The parameter order differs from GetValues: here the third value goes to txtMutation and the
    ''' second to txtRandomization. Callers must keep the two signatures aligned field by field.
    ''' </summary>
    Friend Sub Initialize(ByVal nPopulationSize As Integer, ByVal nRandomization As Integer, ByVal nMutation As Integer, ByVal bManualStop As Boolean, ByVal nMaxIterations As Integer, ByVal nFitness As COptimizerFastSearch.enuFitnessType, ByVal nMinTrades As Integer, ByVal fMaxDrawdown As Single, ByVal nDeviationFunction As COptimizerFastSearch.enuFitnessType, ByVal fMaxDeviation As Single, ByVal nReinitialize As Integer)
        '---------------------------------------------------------------
        'Procedure  : Initialize
        'DateTime   : 29-11-2006 14:05
        '---------------------------------------------------------------
        Dim i As COptimizerFastSearch.enuFitnessType

		' Both lists are cleared first, so calling Initialize again does not duplicate the
		' entries.
		cmbFunction.Items.Clear()
		cmbDeviationFunction.Items.Clear()
		
		' Walks every enum value from enuPPT up to the value 6 and adds a caption for each named
		' case, in ascending enum order. A value with no matching case, such as enuEnd, adds
		' nothing. As a result, each caption's list index matches its place in that order.
		For i = COptimizerFastSearch.enuFitnessType.enuPPT To CType(6, COptimizerFastSearch.enuFitnessType)
			Select Case i
				Case COptimizerFastSearch.enuFitnessType.enuROIWDD
					cmbFunction.Items.Add("ROI / WDD")
					cmbDeviationFunction.Items.Add("ROI / WDD")
				Case COptimizerFastSearch.enuFitnessType.enuROI
					cmbFunction.Items.Add("ROI")
					cmbDeviationFunction.Items.Add("ROI")
				Case COptimizerFastSearch.enuFitnessType.enuPPT
					cmbFunction.Items.Add("PPT")
					cmbDeviationFunction.Items.Add("PPT")
				Case COptimizerFastSearch.enuFitnessType.enuHR
					cmbFunction.Items.Add("HR")
					cmbDeviationFunction.Items.Add("HR")
				Case COptimizerFastSearch.enuFitnessType.enuAvgWin
					cmbFunction.Items.Add("Avg Win")
					cmbDeviationFunction.Items.Add("Avg Win")
				Case COptimizerFastSearch.enuFitnessType.enuAvgWinAvgLoss
					cmbFunction.Items.Add("Avg Win / Avg Loss")
					cmbDeviationFunction.Items.Add("Avg Win / Avg Loss")
				Case COptimizerFastSearch.enuFitnessType.enuEnd

            End Select
        Next i

        ' The enum value is used directly as a list index. This works only while the loop above
        ' adds one item per value, starting at index 0. A value with no matching item makes the
        ' SelectedIndex setter throw.
        cmbFunction.SelectedIndex = nFitness
        cmbDeviationFunction.SelectedIndex = nDeviationFunction

        txtCandidates.Text = nPopulationSize.ToString
        txtRandomization.Text = nRandomization.ToString
        txtMutation.Text = nMutation.ToString

        optManual.Checked = bManualStop
        txtIterations.Text = nMaxIterations.ToString

        txtMinTrades.Text = nMinTrades.ToString
        ' ToString uses the current culture. CSng in GetValues parses with the same culture, so a
        ' value such as 12.5 survives the round trip.
        txtMaxDrawDown.Text = fMaxDrawdown.ToString
        txtMaxDeviation.Text = fMaxDeviation.ToString
        txtReinitialize.Text = nReinitialize.ToString

    End Sub
    
    ''' <summary>
    ''' This method does no validation of its own. Any non-numeric text makes CInt or CSng throw,
    ''' and text beyond Integer range overflows. It relies on ValidateUI having accepted every field
    ''' first.
    ''' </summary>
    Friend Sub GetValues(ByRef nPopulationSize As Integer, ByRef nSurvivors As Integer, ByRef nMutation As Integer, ByRef bManualStop As Boolean, ByRef nMaxIterations As Integer, ByRef nFitness As COptimizerFastSearch.enuFitnessType, ByRef nMinTrades As Integer, ByRef fMaxDrawdown As Single, ByRef nDeviationFunction As COptimizerFastSearch.enuFitnessType, ByRef fMaxDeviation As Single, ByRef nReinitialize As Integer)
        '---------------------------------------------------------------
        'Procedure  : GetValues
        'DateTime   : 29-11-2006 14:05
        '---------------------------------------------------------------

        nPopulationSize = CInt(txtCandidates.Text)
        ' nSurvivors is read from txtRandomization, the box that ValidateUI checks as the Search
        ' Randomization Rate in the range 0 to 100.
        nSurvivors = CInt(txtRandomization.Text)
        nMutation = CInt(txtMutation.Text)
        ' This is the inverse of the SelectedIndex assignment in Initialize: the list position is
        ' cast back to the enum.
        nFitness = CType(cmbFunction.SelectedIndex, COptimizerFastSearch.enuFitnessType)

        nMinTrades = CInt(txtMinTrades.Text)
        fMaxDrawdown = CSng(txtMaxDrawDown.Text)
        nDeviationFunction = CType(cmbDeviationFunction.SelectedIndex, COptimizerFastSearch.enuFitnessType)
        fMaxDeviation = CSng(txtMaxDeviation.Text)
        nReinitialize = CInt(txtReinitialize.Text)

        bManualStop = optManual.Checked
        nMaxIterations = CInt(txtIterations.Text)
    End Sub
    
    ''' <summary>
    ''' Checks the fields in a fixed order and stops at the first failure, returning the Function's
    ''' default of False. When bSilent is True, the method fails without showing any message. It
    ''' reaches True only after every check has passed.
    ''' </summary>
    Private Function ValidateUI(ByVal bSilent As Boolean) As Boolean

		'---------------------------------------------------------------
		'Procedure  : ValidateUI
		'DateTime   : 29-11-2006 11:48
		'---------------------------------------------------------------

		Dim nCandidates As Integer
		Dim nRandomization As Integer
		Dim nSearchRandomization As Integer


        If IsNumeric(txtMutation.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Randomization Rate' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        ' IsNumeric accepts decimals, and CInt rounds them to the nearest even number on a tie.
        ' For example, "100.4" becomes 100 and passes, while "100.6" becomes 101 and fails the
        ' range check.
        nSearchRandomization = CInt(txtMutation.Text)
        If nSearchRandomization < 0 Or nSearchRandomization > 100 Then
            If bSilent = False Then
                MsgBox(TL("The 'Randomization Rate' value needs to be between 0% and 100%."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        'check for the candidates
        If IsNumeric(txtCandidates.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Candidates' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        nCandidates = CInt(txtCandidates.Text)
        If nCandidates < 1 Then
            If bSilent = False Then
                MsgBox(TL("The 'Candidates' value needs to be a positive value."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        If IsNumeric(txtRandomization.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Search Randomization Rate' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        nRandomization = CInt(txtRandomization.Text)
        If nRandomization < 0 Or nRandomization > 100 Then
            If bSilent = False Then
                MsgBox(TL("The 'Search Randomization Rate' value needs to be between 0% and 100%."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        If IsNumeric(txtReinitialize.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Number of iterations before reinitalization' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        ' nRandomization is reused here as a scratch variable for each remaining integer check;
        ' its earlier value is no longer needed.
        nRandomization = CInt(txtReinitialize.Text)
        If nRandomization < 1 Then
            If bSilent = False Then
                MsgBox(TL("The 'Number of iterations before reinitalization' value needs to be a positive value."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        If IsNumeric(txtIterations.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Maximum number of iterations' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        nRandomization = CInt(txtIterations.Text)
        If nRandomization < 1 Then
            If bSilent = False Then
                MsgBox(TL("The 'Maximum number of iterations' value needs to be a positive value."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        ' The last three fields only have to pass IsNumeric; no range applies to them.
        If IsNumeric(txtMinTrades.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Min. Number of Trades' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        If IsNumeric(txtMaxDrawDown.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Max. Draw Down' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If

        If IsNumeric(txtMaxDeviation.Text) = False Then
            If bSilent = False Then
                MsgBox(TL("The 'Max FT/BT Deviation' value needs to be a numeric value!"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
            End If
            Exit Function
        End If
        ValidateUI = True

    End Function
    
    ''' <summary>
    ''' Every caption and tooltip passes through TL, so the displayed text follows the active
    ''' translation.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.Text = TL("Fast Search Settings")
        Me.fraGASettings.Text = TL("Fast Search Settings")
        Me.cmdOK.Text = TL("&OK")
        Me.cmdCancel.Text = TL("&Cancel")
        Me.lblFunction.Text = TL("Search Function:")
        Me.lblRandomizationRate.Text = TL("Randomization Rate (%):")
        Me.lblSearchRandomization.Text = TL("Search Randomization Rate (%):")
        Me.lblCandidates.Text = TL("Candidates:")

        Me.lblReInitialize.Text = TL("Reinitialize Search every:")

        Me.lblIterations.Text = TL("iterations.")
        Me.lblStop.Text = TL("Stop")

        ' These option texts come from TL as written. optManual.Checked is what Initialize and
        ' GetValues map to the manual-stop flag.
        Me.optManual.Text = TL("Automatic")
        Me.optMaxIter.Text = TL("After")
        Me.lblIter.Text = TL("iterations.")

        Me.lblMinNumTrades.Text = TL("Min. Number of Trades:")
        Me.lblMaxDrawdown.Text = TL("Max. Draw Down (%):")
        Me.lblDeviationFunction.Text = TL("Deviation Function:")
        Me.lblMaxDeviation.Text = TL("Max FT/BT Deviation (%):")

        ' Tooltips are also set through TL, so they switch language together with the captions
        ' above.
        ToolTip1.SetToolTip(Me.cmdOK, TL("Accept the changes."))
        ToolTip1.SetToolTip(Me.cmdCancel, TL("Cancel the changes."))
        ToolTip1.SetToolTip(Me.cmbFunction, TL("Select the search function to use."))
        ToolTip1.SetToolTip(Me.txtMutation, TL("Enter the randomization rate:"))
        ToolTip1.SetToolTip(Me.txtRandomization, TL("Enter the search randomization rate."))
        ToolTip1.SetToolTip(Me.txtCandidates, TL("Enter the number of candidates."))
        ToolTip1.SetToolTip(Me.txtReinitialize, TL("How often to reinitialize the search."))
        ToolTip1.SetToolTip(Me.optManual, TL("Stop the search manually."))
        ToolTip1.SetToolTip(Me.optMaxIter, TL("Stop the search after a set number of iterations."))
        ToolTip1.SetToolTip(Me.txtIterations, TL("Number of iterations after which the search is stopped."))
        ToolTip1.SetToolTip(Me.txtMinTrades, TL("Minimum required number of trades."))
        ToolTip1.SetToolTip(Me.txtMaxDrawDown, TL("Maximum allowed draw down."))
        ToolTip1.SetToolTip(Me.cmbDeviationFunction, TL("Select which function to use as deviation constraint."))
        ToolTip1.SetToolTip(Me.txtMaxDeviation, TL("Maximum deviation between forwardtest and backtest results."))

    End Sub
End Class
