''' <summary>
''' Makes or edits a fundamental rule of the criteria library: a range of a fundamental field
''' (ctlFundamentalRange) or a formula over the fields, with its name and description. OK saves it
''' to the library; a rule needs a name that no other rule has.
''' </summary>
Public Class frmFundamentalRuleEditor
    Inherits ObroVia.frmBase

    Public WithEvents txtName As New TextBox
    Public WithEvents txtDescription As New TextBox
    Public WithEvents optRange As New RadioButton
    Public WithEvents optFormula As New RadioButton
    Public WithEvents ctlRange As New ctlFundamentalRange
    Public WithEvents grpFormula As New GroupBox
    Public txtFormula As Editor.TextEditorControl
    Public WithEvents cmdOK As New Button
    Public WithEvents cmdCancel As New Button
    Private ReadOnly lblName As New Label
    Private ReadOnly lblDescription As New Label

    ''' <summary>
    ''' This holds the rule shown. After a successful OK it is replaced by the saved rule, which
    ''' CurrentCriteriaRule returns.
    ''' </summary>
    Private moCriteriaRule As CCriteriaRule
    ''' <summary>
    ''' Empty means a new rule, so OK adds it rather than updating. A typed name equal to this one,
    ''' ignoring case, is not counted as taken.
    ''' </summary>
    Private msOldName As String = ""

    Public Sub New()
        lblName.SetBounds(8, 12, 80, 20)
        txtName.SetBounds(90, 8, 300, 20)
        lblDescription.SetBounds(8, 38, 80, 20)
        txtDescription.SetBounds(90, 34, 300, 20)
        optRange.SetBounds(8, 62, 120, 22)
        optFormula.SetBounds(140, 62, 120, 22)
        ctlRange.SetBounds(8, 88, 400, 200)
        ctlRange.ShowInstantRuleUpdate = False
        grpFormula.SetBounds(8, 88, 400, 200)
        cmdOK.SetBounds(250, 300, 75, 24)
        cmdCancel.SetBounds(333, 300, 75, 24)
        cmdCancel.DialogResult = DialogResult.Cancel
        ' Range mode starts checked and the formula group starts hidden, because both panels share
        ' the same bounds and only one may show.
        optRange.Checked = True
        grpFormula.Visible = False
        txtFormula = New Editor.TextEditorControl(False, BradaTia.AppPath(), "\Dlls\OTLanguage2009.dll", False, False)
        grpFormula.Controls.Add(txtFormula)
        ctlRange.InitializeEditorControl(txtFormula, grpFormula)
        Controls.AddRange(New Control() {lblName, txtName, lblDescription, txtDescription, optRange, optFormula, ctlRange, grpFormula, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        ClientSize = New Size(416, 332)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Fundamental Rule")
        lblName.Text = TL("Name:")
        lblDescription.Text = TL("Description:")
        optRange.Text = TL("Range")
        optFormula.Text = TL("Formula")
        grpFormula.Text = TL("Formula")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>
    ''' Shows the rule; a new range rule starts with percentages when bDefaultPercentSetting is True.
    ''' </summary>
    Public Sub Initialize(ByVal oCriteriaRule As CCriteriaRule, ByVal bDefaultPercentSetting As Boolean)
        moCriteriaRule = oCriteriaRule
        msOldName = oCriteriaRule.Name
        txtName.Text = oCriteriaRule.Name
        txtDescription.Text = oCriteriaRule.Description
        ' The range control is reset before a rule is loaded, so a formula rule leaves it in its
        ' reset state.
        ctlRange.Initialize()
        If oCriteriaRule.CriteriaRuleType = enuCriteriaRuleType.enuFundamentalFormula Then
            ' Checking optFormula unchecks optRange, whose CheckedChanged handler swaps the
            ' panels. bDefaultPercentSetting is not used for formula rules.
            optFormula.Checked = True
            txtFormula.Text = oCriteriaRule.RuleText
        Else
            ctlRange.LoadCriteriaRule(oCriteriaRule, bDefaultPercentSetting)
        End If
    End Sub

    ''' <summary>
    ''' The rule edited, as saved when OK saved it.
    ''' </summary>
    Public ReadOnly Property CurrentCriteriaRule() As CCriteriaRule
        Get
            Return moCriteriaRule
        End Get
    End Property

    ''' <summary>
    ''' Only optRange is handled, since checking optFormula in the same container also unchecks
    ''' optRange and fires this handler.
    ''' </summary>
    Private Sub optRange_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optRange.CheckedChanged
        ctlRange.Visible = optRange.Checked
        grpFormula.Visible = Not optRange.Checked
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim oLibrary As CCriteriaRuleLibrary = CCriteriaRuleLibrary.GetInstance()
        Dim oCriteriaRule As New CCriteriaRule("")
        Dim sName As String = txtName.Text.Trim()
        Dim bSaved As Boolean

        ' A name is rejected when it is empty after trimming, or when it differs from the old name
        ' (ignoring case) and the library already holds it. So changing only the case of a rule's
        ' own name passes.
        If sName.Length = 0 OrElse (String.Compare(sName, msOldName, True) <> 0 AndAlso oLibrary.RuleNameExists(sName)) Then
            ' Under automated testing no message appears, but focus still moves and nothing is
            ' saved.
            If Not ObroVia.modMain.gbAutoTesting Then MsgBox(If(sName.Length = 0, TL("Please give the rule a name."), TL("A rule named %1 exists already.", sName)), MsgBoxStyle.Exclamation, Text)
            txtName.Focus()
            Exit Sub
        End If

        ' Edits go into a fresh copy, so moCriteriaRule stays as it was if saving fails. The copy
        ' takes the old rule's data first, then the edited fields overwrite it.
        moCriteriaRule.CopyTo(oCriteriaRule, False)
        With oCriteriaRule
            .Name = sName
            .Description = txtDescription.Text
            If optFormula.Checked Then
                .CriteriaRuleType = enuCriteriaRuleType.enuFundamentalFormula
                .RuleText = txtFormula.Text
            Else
                .CriteriaRuleType = ctlRange.CriteriaRuleType
                .FieldShortName = ctlRange.FieldShortName
                .FieldDisplayName = ctlRange.FieldDisplayName
                .UpperValue = ctlRange.UpperValue
                .LowerValue = ctlRange.LowerValue
                .IsUsingPercentage = ctlRange.IsUsingPercentages
                ' RangeText reads the type, field and bounds from the copy, so it must run after
                ' they are set.
                .RuleText = RangeText(oCriteriaRule)
            End If
            ' The SQL is built last, from the finished copy, so it matches the formula or range
            ' just entered.
            .SQLText = goSymbolListManager.CreateSQLText(oCriteriaRule)
        End With

        If msOldName.Length = 0 Then
            bSaved = oLibrary.AddSavedRule(sName, oCriteriaRule)
        Else
            bSaved = oLibrary.UpdateRule(msOldName, oCriteriaRule)
            ' After an update the rule is read back from the library under its new name, so the
            ' form keeps the library's own rule.
            oCriteriaRule = oLibrary.FindRuleByName(sName)
        End If
        ' When saving fails the form stays open and moCriteriaRule keeps the earlier rule.
        If Not bSaved Then Exit Sub
        moCriteriaRule = oCriteriaRule
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' How a range rule reads: "P/E Ratio from 5 to 20", "... up to 20", "... from 5"; with
    ''' percentages the bounds are positions among all symbols' values.
    ''' </summary>
    Private Function RangeText(ByVal oCriteriaRule As CCriteriaRule) As String
        ' With percentages both bounds get a "%": lower 5 and upper 20 read "P/E Ratio from 5% to
        ' 20%".
        Dim sUnit As String = If(oCriteriaRule.IsUsingPercentage, "%", "")
        With oCriteriaRule
            Select Case .CriteriaRuleType
                Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                    Return TL("%1 up to %2", .FieldDisplayName, .UpperValue & sUnit)
                Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                    Return TL("%1 from %2", .FieldDisplayName, .LowerValue & sUnit)
                ' This branch covers enuFundamentalRangeBoth and every other type, and it shows
                ' both bounds.
                Case Else
                    Return TL("%1 from %2 to %3", .FieldDisplayName, .LowerValue & sUnit, .UpperValue & sUnit)
            End Select
        End With
    End Function

End Class
