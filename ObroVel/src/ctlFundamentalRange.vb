Imports ObroVia

''' <summary>
''' Panel for one fundamental range rule. It keeps the field combo, the range radios, the two text
''' boxes and the range finder sliders in step. It reports CriteriaRuleChanged only when the rule
''' differs from what it last reported.
''' </summary>
Public Class ctlFundamentalRange

#Region " Windows Form Designer generated code "
#End Region

#Region "Private Constants"
    ''' <summary>
    ''' Non-control keys are refused once a value box holds this many characters.
    ''' </summary>
    Private Const MAX_VALUETEXTLENGTH As Integer = 24
#End Region

#Region " Private Variables "
    Private matFields As SortedList
    ''' <summary>
    ''' False while code writes the text boxes; the TextChanged handlers then return at once.
    ''' </summary>
    Private mbAllowTextChangeEvent As Boolean
    ''' <summary>
    ''' True while code moves the sliders; the slider value handlers then leave the boxes alone.
    ''' </summary>
    Private mbSuspendRangeChangeEvent As Boolean
    ''' <summary>
    ''' True while a rule is loaded or the panel is set up. No CriteriaRuleChanged is raised, and
    ''' the radio and percentage handlers return.
    ''' </summary>
    Private mbLoadingCriteriaRule As Boolean

    'these are used to determine if a change to the rule settings occured
    Private msPreviousFieldShortName As String
    Private msPreviousFieldDisplayName As String
    Private msPreviousUpperValue As Decimal
    Private msPreviousLowerValue As Decimal
    Private msPreviousCriteriaType As enuCriteriaRuleType
#End Region

#Region " Events "
    ''' <summary>
    ''' Raised only when the field, a value or the rule type differs from the last report, and never
    ''' during a load.
    ''' </summary>
    Public Event CriteriaRuleChanged(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Properties "

    ''' <summary>
    ''' As in the other getters here, when the filter accepts an exception it is logged and the
    ''' getter leaves the Try. It then returns the type's default: Nothing, 0 or False.
    ''' </summary>
    Public Property FieldShortName() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Return ctlFundamentalFields.SelectedField.sAbbreviation

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
        End Get

        Set(ByVal Value As String)
            ctlFundamentalFields.SetSelectedField(Value, True)

        End Set
    End Property

    Public ReadOnly Property FieldDisplayName() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Return ctlFundamentalFields.SelectedField.sName

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
        End Get

    End Property

    Public Property UpperValue() As Decimal
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Return USDecimalValue(txtUpperValue.Text)

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
        End Get
        Set(ByVal Value As Decimal)

            ' Writing Text raises TextChanged. Unless mbAllowTextChangeEvent is off, that starts
            ' the typed-input path with its wait.
            txtUpperValue.Text = DecimalToLocalString(Value)

        End Set
    End Property

    Public Property LowerValue() As Decimal
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Return USDecimalValue(txtLowerValue.Text)

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try
        End Get
        Set(ByVal Value As Decimal)
            txtLowerValue.Text = DecimalToLocalString(Value)

        End Set
    End Property

    ''' <summary>
    ''' The getter returns enuBlank only when no button is checked.
    ''' </summary>
    Public Property CriteriaRuleType() As enuCriteriaRuleType
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Select Case True
                    Case optRangeBoth.Checked
                        Return enuCriteriaRuleType.enuFundamentalRangeBoth
                    Case optRangeUpper.Checked
                        Return enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                    Case optRangeLower.Checked
                        Return enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                    Case Else
                        Return enuCriteriaRuleType.enuBlank
                End Select

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try

        End Get

        Set(ByVal Value As enuCriteriaRuleType)
            ' enuBlank or any other value leaves the buttons as they are. Checking a button here
            ' goes through RangeTypeChanged unless a load is flagged.
            Select Case Value
                Case enuCriteriaRuleType.enuFundamentalRangeBoth
                    optRangeBoth.Checked = True

                Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                    optRangeUpper.Checked = True

                Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                    optRangeLower.Checked = True
            End Select

        End Set
    End Property

    Public WriteOnly Property ShowInstantRuleUpdate() As Boolean
        Set(ByVal Value As Boolean)
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                chkInstantRuleUpdate.Visible = Value

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try

        End Set
    End Property

    Public Property IsInstantRuleUpdateOn() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Return chkInstantRuleUpdate.Checked

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try

        End Get
        Set(ByVal Value As Boolean)
            chkInstantRuleUpdate.Checked = Value

        End Set
    End Property

    Public Property IsUsingPercentages() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                Return chkUsePercentage.Checked

            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

            End Try

        End Get
        Set(ByVal Value As Boolean)
            ' The two % labels always follow the check box, whichever way it was set.
            chkUsePercentage.Checked = Value
            lblPercentage1.Visible = chkUsePercentage.Checked
            lblPercentage2.Visible = chkUsePercentage.Checked

        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Order matters here. The radio handlers are attached before Reset, so the Range button that
    ''' Reset checks goes through RangeTypeChanged. That handler returns early because loading is
    ''' flagged.
    ''' </summary>
    Public Sub Initialize()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            mbLoadingCriteriaRule = True
            Call ctlFundamentalFields.Initialize()

            Call AddRangeTypeEventHandlers()

            Call Reset(False)
            mbLoadingCriteriaRule = False

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Raises CriteriaRuleChanged only when the field, either value or the rule type differs from
    ''' the snapshot taken at the previous call. Either way it then takes a new snapshot. A call
    ''' with nothing changed, such as a drag that ends where it began, raises nothing. During a load
    ''' it does nothing at all, and the snapshot is left as it was.
    ''' </summary>
    Private Sub RaiseCriteriaRuleUpdatedEvent()

        If mbLoadingCriteriaRule = True Then Exit Sub

        'we need to check if something did not change, if it didn't change, we can not raise the event
        If msPreviousFieldShortName = FieldShortName Then
            If msPreviousFieldDisplayName = FieldDisplayName Then
                If msPreviousUpperValue = UpperValue Then
                    If msPreviousLowerValue = LowerValue Then
                        If msPreviousCriteriaType = CriteriaRuleType Then
                            GoTo UpdateChangeChecks

                        End If
                    End If
                End If
            End If
        End If

        'something changed so we can proceed with raising the event
        RaiseEvent CriteriaRuleChanged(Me, New System.EventArgs)

' Both paths reach this point, so the snapshot always matches what the panel showed at this call.
UpdateChangeChecks:
        're-initialize our changed checks
        msPreviousFieldShortName = FieldShortName
        msPreviousFieldDisplayName = FieldDisplayName
        msPreviousUpperValue = UpperValue
        msPreviousLowerValue = LowerValue
        msPreviousCriteriaType = CriteriaRuleType

    End Sub

    Private Sub ResetTempVariables()

        'clear the temp variables we use to check for changes
        msPreviousFieldShortName = ""
        msPreviousFieldDisplayName = ""
        msPreviousUpperValue = 0
        msPreviousLowerValue = 0
        msPreviousCriteriaType = enuCriteriaRuleType.enuBlank

    End Sub

    Private Sub LoadTempVariables(ByVal oCriteriaRule As CCriteriaRule)

        'assign the temp variables we use to check for changes
        'so we can avoid having extra updates performed on the worksheet
        With oCriteriaRule
            msPreviousFieldShortName = oCriteriaRule.FieldShortName
            msPreviousFieldDisplayName = oCriteriaRule.FieldDisplayName
            msPreviousUpperValue = oCriteriaRule.UpperValue
            msPreviousLowerValue = oCriteriaRule.LowerValue
            msPreviousCriteriaType = oCriteriaRule.CriteriaRuleType

        End With

    End Sub

    ''' <summary>
    ''' Copies both slider values into the boxes with both flags set, so neither the slider handlers
    ''' nor the text handlers echo the change back.
    ''' </summary>
    Public Sub SetValuesToRangeFinder()

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            With Me.ctlRangeFinderTool
                .SuspendLayout()

                mbSuspendRangeChangeEvent = True
                mbAllowTextChangeEvent = False

                'assign the values
                UpperValue = .ValueUpperSlider
                LowerValue = .ValueLowerSlider

                mbAllowTextChangeEvent = True
                mbSuspendRangeChangeEvent = False

                .ResumeLayout()

            End With

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Shows a stored rule without reporting it. mbLoadingCriteriaRule keeps every handler on the
    ''' way from raising CriteriaRuleChanged. The other two flags keep the text and slider handlers
    ''' from feeding each other.
    ''' </summary>
    Public Sub LoadCriteriaRule(ByVal oCriteriaRule As CCriteriaRule, ByVal bDefaultPercentSetting As Boolean)

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim lRuleType As enuCriteriaRuleType

            mbLoadingCriteriaRule = True

            With Me.ctlRangeFinderTool
                .SuspendLayout()

                mbSuspendRangeChangeEvent = True
                mbAllowTextChangeEvent = False

                'set the values based on criteria type
                With oCriteriaRule
                    lRuleType = oCriteriaRule.CriteriaRuleType

                    'if the criteria is set to blank, return the range bars
                    'to their original positions and exit this sub
                    If lRuleType = enuCriteriaRuleType.enuBlank Then
                        ' A blank rule is shown as the default panel. The early exit skips the
                        ' restore at the end, so all three flags are put back here.
                        Me.IsUsingPercentages = bDefaultPercentSetting
                        Me.ctlRangeFinderTool.IsUsingPercentages = bDefaultPercentSetting
                        Me.Reset(True)

                        mbSuspendRangeChangeEvent = False
                        mbAllowTextChangeEvent = True
                        mbLoadingCriteriaRule = False
                        Me.ctlRangeFinderTool.ResumeLayout()
                        Exit Sub

                    End If

                    'set the field name of the fundamental field
                    'in worksheet watch with the scripted rule
                    Me.ctlFundamentalFields.SetSelectedField(.FieldShortName, True)

                    'load temporary variables that track if a change is made
                    Call LoadTempVariables(oCriteriaRule)

                    ' The field was selected first, which can reload the range finder and rewrite
                    ' the boxes; the rule's values applied afterwards win. The snapshot comes from
                    ' the rule, so the first real edit is compared with what was stored.
                    Me.IsUsingPercentages = oCriteriaRule.IsUsingPercentage

                    'now set the control values
                    Select Case .CriteriaRuleType
                        Case enuCriteriaRuleType.enuFundamentalRangeBoth
                            Me.optRangeBoth.Checked = True
                            Me.txtUpperValue.Enabled = True
                            Me.txtLowerValue.Enabled = True
                            Me.UpperValue = .UpperValue
                            Me.LowerValue = .LowerValue
                            Me.ctlRangeFinderTool.IsUsingPercentages = .IsUsingPercentage

                            Me.ctlRangeFinderTool.SetPositionsFromValues(CDbl(.LowerValue), CDbl(.UpperValue), True)
                            Me.ctlRangeFinderTool.RangeType = enuRangeType.enuBothUpperandLower
                        Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                            Me.optRangeUpper.Checked = True
                            Me.txtLowerValue.Enabled = False
                            Me.txtUpperValue.Enabled = True
                            Me.UpperValue = .UpperValue
                            Me.ctlRangeFinderTool.IsUsingPercentages = .IsUsingPercentage

                            ' An upper-only rule pins the lower bar at MinValue; a lower-only rule
                            ' pins the upper bar at MaxValue.
                            Me.ctlRangeFinderTool.SetPositionsFromValues(Me.ctlRangeFinderTool.MinValue, CDbl(.UpperValue), False)
                            Me.ctlRangeFinderTool.RangeType = enuRangeType.enuUpperRangeOnly
                        Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                            Me.optRangeLower.Checked = True
                            Me.txtUpperValue.Enabled = False
                            Me.txtLowerValue.Enabled = True
                            Me.LowerValue = .LowerValue
                            Me.ctlRangeFinderTool.IsUsingPercentages = .IsUsingPercentage

                            Me.ctlRangeFinderTool.SetPositionsFromValues(CDbl(.LowerValue), Me.ctlRangeFinderTool.MaxValue, True)
                            Me.ctlRangeFinderTool.RangeType = enuRangeType.enuLowerRangeOnly
                    End Select

                End With

                ' Type, field and both values are set again last, so the boxes end up holding the
                ' rule's numbers whatever the handlers above wrote. In a one-sided rule the unused
                ' box still receives the stored value.
                Me.CriteriaRuleType = oCriteriaRule.CriteriaRuleType

                'set the values from the criteria rule
                Me.FieldShortName = oCriteriaRule.FieldShortName
                Me.UpperValue = oCriteriaRule.UpperValue
                Me.LowerValue = oCriteriaRule.LowerValue

                mbAllowTextChangeEvent = True
                mbSuspendRangeChangeEvent = False

                .ResumeLayout()

                mbLoadingCriteriaRule = False

            End With

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns the panel to Range on the first field with the range finder re-initialised.
    ''' bFireChangeEvent is passed on to the field combo.
    ''' </summary>
    Public Sub Reset(ByVal bFireChangeEvent As Boolean)

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            optRangeBoth.Checked = True
            Call ctlFundamentalFields.ChangeSelectedIndex(0, bFireChangeEvent)
            ctlRangeFinderTool.Initialize()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Debounces typing. Every 20 ms it pumps the message queue so further keystrokes can reach the
    ''' box. It returns once the uppercased text has stayed the same for 50 polls in a row, roughly
    ''' one second after the last change, or at once when the box is empty. Any change restarts the
    ''' count, so steady typing keeps it waiting.
    ''' </summary>
    Private Sub WaitForStringToStopChanging(ByRef sSearchString As String, ByVal txtTargetTextBox As TextBox)
        Dim iSleepCount As Integer = 0

        Do While iSleepCount < 50
            System.Threading.Thread.Sleep(20)
            ' DoEvents lets other handlers of this control run inside the wait, which is why
            ' callers clear mbAllowTextChangeEvent before calling.
            Application.DoEvents()

            If sSearchString <> txtTargetTextBox.Text.ToUpper Then
                sSearchString = txtTargetTextBox.Text.ToUpper
                iSleepCount = 0
            Else
                iSleepCount = iSleepCount + 1
            End If

            If sSearchString.Length = 0 Then Exit Do
        Loop

    End Sub

    Private Sub AddRangeTypeEventHandlers()
        AddHandler optRangeBoth.CheckedChanged, AddressOf RangeTypeChanged
        AddHandler optRangeUpper.CheckedChanged, AddressOf RangeTypeChanged
        AddHandler optRangeLower.CheckedChanged, AddressOf RangeTypeChanged

    End Sub

    ''' <summary>
    ''' Fits the editor inside ctlParentControl with 10 px side margins and 20 px top and bottom
    ''' margins. A 400×300 parent gives a 380×260 editor placed at (10,20).
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub InitializeEditorControl(ByRef txtIDEControl As Editor.TextEditorControl, ByVal ctlParentControl As Control)

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' initialize text editor control
            With txtIDEControl
                .Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                            Or System.Windows.Forms.AnchorStyles.Left) _
                            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
                .IsIconBarVisible = True
                .Location = New System.Drawing.Point(10, 20)
                .ShowVRuler = True
                .Size = New System.Drawing.Size(ctlParentControl.Width - 20, ctlParentControl.Height - 40)
                .TabStop = False
                .TextEditorProperties.VerticalRulerRow = 599
                .ShowHRuler = False
                .ShowVRuler = True
                Call .Intellisense()
                .ShowLineNumbers = False
                .AutoScrollMargin = New Size(0, 0)
                ' The scroll margin is half the editor size, 190×130 in that example.
                .SetAutoScrollMargin(CInt(.Width / 2), CInt(.Height / 2))

            End With

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' Handles a switch between Range, Below and Above. Each switch raises CheckedChanged for both
    ''' the old and the new button. The unchecked one is ignored so the work runs once. These
    ''' handlers are attached in Initialize, so nothing runs here before that.
    ''' </summary>
    Private Sub RangeTypeChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim curRadioButton As RadioButton = CType(sender, RadioButton)

            'we only want to look at checked events
            If curRadioButton.Checked = False Then Exit Sub

            'if we are in the middle of loading criteria, exit the sub
            If mbLoadingCriteriaRule = True Then Exit Sub

            mbSuspendRangeChangeEvent = True
            mbAllowTextChangeEvent = False

            With Me.ctlRangeFinderTool

                If optRangeBoth.Checked Then
                    Me.ctlRangeFinderTool.RangeType = enuRangeType.enuBothUpperandLower

                    ' Empty or non-numeric boxes take the slider's outer limits so the conversions
                    ' below get a number. In a closed range a lower value above the upper one is
                    ' then pulled down to it: lower 50 and upper 20 become 20 and 20.
                    If Not IsNumeric(txtLowerValue.Text) Then Me.LowerValue = CDec(.MinValue)
                    If Not IsNumeric(txtUpperValue.Text) Then Me.UpperValue = CDec(.MaxValue)

                    'FOR CLOSED RANGE, ENSURE LHS IS LESS THAN RHS
                    If CDec(Me.txtLowerValue.Text) > CDec(Me.txtUpperValue.Text) Then Me.txtLowerValue.Text = Me.txtUpperValue.Text

                    Me.txtLowerValue.Enabled = True
                    Me.txtUpperValue.Enabled = True
                    Call .SetPositionsFromValues(CDbl(Convert.ToDecimal(Me.txtLowerValue.Text)), CDbl(Convert.ToDecimal(Me.txtUpperValue.Text)), True)
                End If

                If optRangeUpper.Checked Then
                    Me.ctlRangeFinderTool.RangeType = enuRangeType.enuUpperRangeOnly

                    If Not IsNumeric(txtUpperValue.Text) Then Me.UpperValue = CDec(.MaxValue)

                    Me.txtLowerValue.Enabled = False
                    Me.txtUpperValue.Enabled = True
                    ' With only a Below bound, the lower bar sits at MinValue.
                    Call .SetPositionsFromValues(.MinValue, CDbl(Convert.ToDecimal(Me.txtUpperValue.Text)), False)
                End If

                If optRangeLower.Checked Then
                    Me.ctlRangeFinderTool.RangeType = enuRangeType.enuLowerRangeOnly

                    If Not IsNumeric(txtLowerValue.Text) Then Me.LowerValue = CDec(.MinValue)

                    Me.txtLowerValue.Enabled = True
                    Me.txtUpperValue.Enabled = False
                    ' With only an Above bound, the upper bar sits at MaxValue.
                    Call .SetPositionsFromValues(CDbl(Convert.ToDecimal(Me.txtLowerValue.Text)), .MaxValue, True)
                End If

            End With

            mbAllowTextChangeEvent = True
            mbSuspendRangeChangeEvent = False
            Call ctlRangeFinderTool.Refresh()
            Call Me.Refresh()

            ' Switching to a type that leaves every tracked value as last reported raises nothing.
            Call RaiseCriteriaRuleUpdatedEvent()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Handles typing in the Below box, once per burst of typing. The flag is cleared and the input
    ''' is allowed to settle. Only a non-empty numeric result is applied; anything else changes
    ''' neither the slider nor the rule. The flag is turned back on at the end either way.
    ''' </summary>
    Private Sub txtUpperValue_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtUpperValue.TextChanged

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim decNewText As Decimal

            If mbAllowTextChangeEvent = False Then Exit Sub

            'turn off txtValue_TextChanged
            mbAllowTextChangeEvent = False

            ' wait for user to stop entering a value
            Call WaitForStringToStopChanging(Me.txtUpperValue.Text, Me.txtUpperValue)

            ' Text was passed ByRef above, so on return VB wrote the final uppercased string back
            ' into the box and raised TextChanged once more. That re-entry returns at once because
            ' the flag is still off.
            If Me.txtUpperValue.Text.Length > 0 Then
                If IsNumeric(Me.txtUpperValue.Text) Then
                    decNewText = Me.UpperValue

                    'we want to limit the values in the text boxes
                    'so only the upper value of the range finder is shown
                    'BLUE BRICK CAN HAVE THE UPPER AND LOWER BARS MOVED OVER EACH OTHER
                    'BUT THE DISPLAYED VALUES MUST NOT BE REVERSED
                    If decNewText < ctlRangeFinderTool.ValueLowerSlider Then
                        Call MessageBox.Show(TL("The value for the 'Below' range bar must not be" & ControlChars.NewLine & _
                                                "less than the value for the 'Above' range bar."), _
                                             TL("OmniScan Fundamental Range Editor"), _
                                                 MessageBoxButtons.OK, MessageBoxIcon.Information)

                        decNewText = ctlRangeFinderTool.ValueLowerSlider
                        Me.UpperValue = decNewText
                    End If

                    Me.ctlRangeFinderTool.ValueUpperSlider = decNewText

                    'call to raise the criteria updated event
                    Call RaiseCriteriaRuleUpdatedEvent()
                End If
            End If

            'turn on txtValue_TextChanged
            mbAllowTextChangeEvent = True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Mirror of the Below box for the Above box. A typed value over the upper slider is lowered to
    ''' it: with the upper slider at 40, typing 55 gives 40.
    ''' </summary>
    Private Sub txtLowerValue_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtLowerValue.TextChanged

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim decNewText As Decimal

            If mbAllowTextChangeEvent = False Then Exit Sub

            'turn off txtValue_TextChanged
            mbAllowTextChangeEvent = False

            ' wait for user to stop entering a value
            Call WaitForStringToStopChanging(Me.txtLowerValue.Text, Me.txtLowerValue)

            If Me.txtLowerValue.Text.Length > 0 Then
                If IsNumeric(Me.txtLowerValue.Text) Then
                    decNewText = Me.LowerValue

                    'we want to limit the values in the text boxes
                    'so only the lower value of the range finder is shown
                    'BLUE BRICK CAN HAVE THE UPPER AND LOWER BARS MOVED OVER EACH OTHER
                    'BUT THE DISPLAYED VALUES MUST NOT BE REVERSED
                    If decNewText > ctlRangeFinderTool.ValueUpperSlider Then
                        Call MessageBox.Show(TL("The value for the 'Above' range bar must not be" & ControlChars.NewLine & _
                                                "less than the value for the 'Below' range bar."), _
                                             TL("OmniScan Fundamental Range Editor"), _
                                                 MessageBoxButtons.OK, MessageBoxIcon.Information)

                        decNewText = ctlRangeFinderTool.ValueUpperSlider
                        Me.LowerValue = decNewText
                    End If

                    Me.ctlRangeFinderTool.ValueLowerSlider = decNewText

                    'call to raise the criteria updated event
                    Call RaiseCriteriaRuleUpdatedEvent()
                End If
            End If

            'turn on txtValue_TextChanged
            mbAllowTextChangeEvent = True

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Mirrors a lower-bar move into its box. The box is emptied for a Below-only range, where that
    ''' bar is not part of the rule. The write is made with mbAllowTextChangeEvent off, so
    ''' TextChanged neither waits nor pushes back into the slider. It is skipped while code that
    ''' moves the sliders itself has set mbSuspendRangeChangeEvent.
    ''' </summary>
    Private Sub ctlRangeFinderTool_LowerValueChanged(ByVal sender As Object, ByVal decNewValue As Decimal) Handles ctlRangeFinderTool.LowerValueChanged

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            If mbSuspendRangeChangeEvent = False Then

                mbAllowTextChangeEvent = False

                If Me.ctlRangeFinderTool.RangeType = enuRangeType.enuUpperRangeOnly Then
                    Me.txtLowerValue.Text = ""
                Else
                    Me.txtLowerValue.Text = DecimalToLocalString(decNewValue)
                End If

                mbAllowTextChangeEvent = True
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Same for the upper bar; its box is emptied for an Above-only range.
    ''' </summary>
    Private Sub ctlRangeFinderTool_UpperValueChanged(ByVal sender As Object, ByVal decNewValue As Decimal) Handles ctlRangeFinderTool.UpperValueChanged

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            If mbSuspendRangeChangeEvent = False Then

                mbAllowTextChangeEvent = False

                If Me.ctlRangeFinderTool.RangeType = enuRangeType.enuLowerRangeOnly Then
                    Me.txtUpperValue.Text = ""
                Else
                    Me.txtUpperValue.Text = DecimalToLocalString(Convert.ToDecimal(decNewValue))
                End If

                mbAllowTextChangeEvent = True
            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Reports slider changes. Changes that left the rule as last reported raise nothing.
    ''' </summary>
    Private Sub ctlRangeFinderTool_RangeUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRangeFinderTool.RangeUpdated

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            'call to raise the criteria updated event
            Call RaiseCriteriaRuleUpdatedEvent()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Retargets the range finder to the newly selected field and copies its slider values into the
    ''' boxes. An empty field name skips that part. Both branches write the boxes with
    ''' mbAllowTextChangeEvent off; the first branch turns it off only for the writes and back on
    ''' after them.
    ''' </summary>
    Private Sub FundamentalFieldChanged(sender As Object, e As EventArgs) Handles ctlFundamentalFields.FundamentalFieldChanged

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim oFundamentalField As TypeOmniField

            oFundamentalField = Me.ctlFundamentalFields.SelectedField

            With oFundamentalField
                'toggle the flag to not fire text changed for the lower and upper text boxes
                'This is done since the rangefinder 'Range Updated' event will automatically
                'initialize the upper and lower text box values
                If .sName.Length > 0 Then
                    Me.ctlRangeFinderTool.Multiplier = ctlFundamentalFields.SelectedFieldMultiplier
                    Me.ctlRangeFinderTool.Precision = ctlFundamentalFields.SelectedFieldPrecision

                    Me.ctlRangeFinderTool.SetDataPoints(.adPointValues)

                    'we do not need to fire the 'criteria updated' event here
                    'since the 'Rangefinder Updated' event will be raised from
                    'the rangefinder time

                    If mbAllowTextChangeEvent = True Then
                        mbAllowTextChangeEvent = False

                        Me.UpperValue = Me.ctlRangeFinderTool.ValueUpperSlider
                        Me.LowerValue = Me.ctlRangeFinderTool.ValueLowerSlider

                        mbAllowTextChangeEvent = True
                    Else
                        Me.UpperValue = Me.ctlRangeFinderTool.ValueUpperSlider
                        Me.LowerValue = Me.ctlRangeFinderTool.ValueLowerSlider

                    End If
                End If

                ' Nothing is raised during a load; otherwise only a real change is reported.
                If mbLoadingCriteriaRule = False Then Call RaiseCriteriaRuleUpdatedEvent()
            End With

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Filters keys before they reach the Above box. Once the text holds 24 characters, every
    ''' non-control key is refused. The count includes any selection the key would replace, so with
    ''' all 24 characters selected, typing "5" still beeps. The key then goes to CheckForValidChr
    ''' with the text left and right of the selection, which is the part the key keeps.
    ''' </summary>
    Private Sub txtLowerValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLowerValue.KeyPress

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim sLeftOfCursor As String
            Dim sRightOfCursor As String

            'we need to only allow numeric values
            If Me.txtLowerValue.Text.Length >= MAX_VALUETEXTLENGTH Then
                If Not Char.IsControl(e.KeyChar) Then
                    Call Beep()
                    e.Handled = True

                End If
            End If

            ' get left part of text
            sLeftOfCursor = txtLowerValue.Text.Substring(0, txtLowerValue.SelectionStart)

            ' get right part of text
            sRightOfCursor = txtLowerValue.Text.Substring(txtLowerValue.SelectionStart + txtLowerValue.SelectionLength)

            ' check for valid characters
            If Not CheckForValidChr(e.KeyChar, sLeftOfCursor, sRightOfCursor) Then
                Call Beep()
                e.Handled = True

            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Same filtering as for the Above box, applied to the Below box.
    ''' </summary>
    Private Sub txtUpperValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUpperValue.KeyPress

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim sLeftOfCursor As String
            Dim sRightOfCursor As String

            'we need to only allow numeric values
            If Me.txtUpperValue.Text.Length >= MAX_VALUETEXTLENGTH Then
                If Not Char.IsControl(e.KeyChar) Then
                    Call Beep()
                    e.Handled = True

                End If
            End If

            ' get left part of text
            sLeftOfCursor = txtUpperValue.Text.Substring(0, txtUpperValue.SelectionStart)

            ' get right part of text
            sRightOfCursor = txtUpperValue.Text.Substring(txtUpperValue.SelectionStart + txtUpperValue.SelectionLength)

            ' check for valid characters
            If Not CheckForValidChr(e.KeyChar, sLeftOfCursor, sRightOfCursor) Then
                Call Beep()
                e.Handled = True

            End If

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

    ''' <summary>
    ''' Decides whether chrNewChar may replace the current selection, given the text left and right
    ''' of it. A Case that matches but whose test fails ends at the final Return False. The
    ''' culture's group and decimal separators must each be one character, since Convert.ToChar
    ''' throws on any other length.
    ''' </summary>
    Private Function CheckForValidChr(ByVal chrNewChar As Char, ByVal sTextBefore As String, ByVal sTextAfter As String) As Boolean
        Dim iGroupStartOffset As Integer
        Dim iGroupEndOffset As Integer
        Dim iDecimalStartOffset As Integer
        Dim iDecimalEndOffset As Integer

        'get the separators for the numbers
        Dim sThousandsSeparator As String
        Dim sDecimalSeparator As String

        sThousandsSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
        sDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        'get the separator positions
        iGroupStartOffset = sTextBefore.LastIndexOf(sThousandsSeparator)
        iGroupEndOffset = sTextAfter.IndexOf(sThousandsSeparator)
        iDecimalStartOffset = sTextBefore.LastIndexOf(sDecimalSeparator)
        iDecimalEndOffset = sTextAfter.IndexOf(sDecimalSeparator)

        'combine before and after to examine result
        Dim sTextValue As String = sTextBefore & sTextAfter

        'we should only allow the minus sign once in the string

        If sTextAfter.IndexOf("-") >= 0 Then Return False

        Select Case chrNewChar

            ' A minus is accepted only with nothing left of the cursor. Any key is already refused
            ' while a minus lies to its right, so the text holds at most one minus, and only in
            ' front.
            Case "-"c
                ' for the minus sign, we have to make sure it is first
                If sTextBefore.Length = 0 Then
                    Return True
                End If

            ' Accepted when the first decimal separator right of the cursor is exactly three
            ' characters on, so a full group of three digits follows the separator. For example,
            ' in "1234.5" with the cursor after "1", the right part "234.5" has "." at index 3,
            ' and the key gives "1,234.5".
            Case Convert.ToChar(sThousandsSeparator)
                'only want to allow the locale setting's thousands separator to be used once
                'means if the text has the decimal separator and we try to enter
                'the thousands separator before the decimal separator
                'allow the thousands separator key to be entered
                'here we want to ignore the 'move cursor' operation
                'and only allow the comma to be inserted if
                'we are:  < to the left of the decimal separator
                '          > to the left of the group separator
                '          > have the decimal separator to the right
                '          > have no separators to the rule of the cursor
                If (sTextAfter.IndexOf(sDecimalSeparator) >= 0 AndAlso iDecimalEndOffset = 3) _
                OrElse (sTextBefore.Length > 0 _
                    AndAlso sTextBefore.IndexOf(sDecimalSeparator) < 0 _
                    AndAlso (iGroupStartOffset < 0 _
                    OrElse iGroupStartOffset = sTextBefore.Length - 3) _
                    AndAlso (iGroupEndOffset < 0 _
                    OrElse iGroupEndOffset = 3) _
                    AndAlso sTextAfter.IndexOf(sDecimalSeparator) < 0) Then
                    Return True
                End If

            ' Only one decimal separator may exist outside the selection. With "12.5" and ".5"
            ' selected the rest is "12", so the key is accepted.
            Case Convert.ToChar(sDecimalSeparator)
                ' if there is no decimal in the value, we can enter a separator anywhere
                If sTextValue.IndexOf(sDecimalSeparator) < 0 Then
                    Return True
                End If

            ' Digits are always accepted here; the length cap is applied in the KeyPress handlers.
            Case "0"c, "1"c, "2"c, "3"c, "4"c, _
                 "5"c, "6"c, "7"c, "8"c, "9"c
                Return True

            Case Else
                ' Control keys such as Backspace pass so the box can still be edited.
                If Char.IsControl(chrNewChar) Then Return True

        End Select

        ' not a valid char, so return false
        Return False

    End Function

    ''' <summary>
    ''' Returns True when sCheckValue contains a match for the pattern built with the current
    ''' culture's separators. ExplicitCapture keeps only the named groups. If an exception is caught
    ''' and logged, the function ends without a Return and so yields False.
    ''' </summary>
    Public Function CheckForValidValue(ByVal sCheckValue As String) As Boolean

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Dim regexNumericValue As System.Text.RegularExpressions.Regex

            'we know that the value passed in is already verified as a number
            'now we need to ensure it is the correct format
            'Continuing after this function with
            'a good value will assign the new value to the code
            'This will change the value to have the proper group separators (if selected)
            'In this case the value entered will be reformatted with
            'the current group separator for the current culture
            'simply checking IsNumeric will not caption situations where the value is invalid
            'it will just continue with the current locale
            '
            'here, we ensure that the value is of valid format
            'before we reformat or pass it back to the user
            regexNumericValue = New System.Text.RegularExpressions.Regex( _
                String.Format("(?'NumericValueLocal'{0})", GetNumericValuePattern(True)), _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.ExplicitCapture _
                 Or System.Text.RegularExpressions.RegexOptions.IgnorePatternWhitespace)

            Return regexNumericValue.IsMatch(sCheckValue)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)

        End Try

    End Function

    ''' <summary>
    ''' Builds the pattern for a typed number. It allows an optional minus, then either digits with
    ''' a group separator every three places or plain digits. An optional decimal separator and
    ''' fraction may follow, then a space, a percent sign or the end of the text. With local
    ''' separators off, "," and "." are used.
    ''' </summary>
    Private Function GetNumericValuePattern(ByVal bUseLocalSeparators As Boolean) As String

        'optionally allow a minus sign
        'allow at most a range of three numeric characters with group separator
        'optionally include at most one decimal point
        'followed by any number of fractional digits

        'get the separators for the numbers
        Dim sThousandsSeparator As String = ","
        Dim sDecimalSeparator As String = "."

        If bUseLocalSeparators = True Then
            sThousandsSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
            sDecimalSeparator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Else
            'use the invariant culture separators
        End If

        'if we are allowing any number of characters, we look for alternatives
        'first we look for a match that has at least a 1 character number
        'followed by any number of digits with a maximum of three digits between each group separator
        'second we look for a match that has at least a 1 character number
        'followed by any number of digits with NO group separators
        Dim sRegexWithGroupSeparators As String = String.Concat( _
                                            "(?'GroupSep'[-]?\d([\d]{0,2}(", _
                                            sThousandsSeparator, _
                                            "\d\d\d)+)([", sDecimalSeparator, "])?[\d]*(\s|%|$))")

        ' The first alternative matches "-1,234,567.89%" as "1" followed by groups of three. This
        ' one takes ungrouped forms such as "1234.5" or "-7%".
        Dim sRegexWithoutGroupSeparators As String = "(?'NoGroupSep'[-]?\d[\d]*([" & sDecimalSeparator & "])?[\d]*(\s|%|$))"

        'match any of the consituant REQUIRED options
        Return String.Format("{0}|{1}", sRegexWithGroupSeparators, sRegexWithoutGroupSeparators)

    End Function

    ''' <summary>
    ''' A change made from code during a load does nothing here. Otherwise the setter assigns
    ''' Checked its current value, which raises no second CheckedChanged. It then shows the labels
    ''' and re-reads the slider values in the new mode.
    ''' </summary>
    Private Sub chkUsePercentage_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUsePercentage.CheckedChanged

        Dim sNativeExceptionInfo As String = String.Empty
        Try
            'if we are in the middle of loading criteria, exit the sub
            If mbLoadingCriteriaRule = True Then Exit Sub

            Me.IsUsingPercentages = Me.chkUsePercentage.Checked
            Me.ctlRangeFinderTool.IsUsingPercentages = Me.chkUsePercentage.Checked

            'set the new range bar positions accordingly
            'reset the values in the range textboxes along with this
            Call SetValuesToRangeFinder()

            Call Me.Refresh()

            'call to raise the criteria updated event
            Call RaiseCriteriaRuleUpdatedEvent()

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

        End Try

    End Sub

#End Region

#Region " Translation "

    ''' <summary>
    ''' Captions and tool tips go through TL; the tool tips are set only here.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        optRangeBoth.Text = TL("Range")
        optRangeUpper.Text = TL("Below")
        optRangeLower.Text = TL("Above")
        lblSelectItem.Text = TL("Select Item:")

        ToolTip1.SetToolTip(ctlRangeFinderTool, TL("Move the sliders to adjust the 'Above' and 'Below' values."))
        ToolTip1.SetToolTip(optRangeBoth, TL("Both the 'Above' and 'Below' values will be used."))
        ToolTip1.SetToolTip(optRangeUpper, TL("The 'Below' value only will be used."))
        ToolTip1.SetToolTip(optRangeLower, TL("The 'Above' value only will be used."))

    End Sub

#End Region

End Class
