<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlFundamentalRange
    Inherits ObroVia.ctlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ttFundamentalField = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.optRangeBoth = New System.Windows.Forms.RadioButton()
        Me.optRangeUpper = New System.Windows.Forms.RadioButton()
        Me.optRangeLower = New System.Windows.Forms.RadioButton()
        Me.txtUpperValue = New System.Windows.Forms.TextBox()
        Me.txtLowerValue = New System.Windows.Forms.TextBox()
        Me.ctlRangeFinderTool = New ObroVel.ctlRangeFinder()
        Me.lblSelectItem = New System.Windows.Forms.Label()
        Me.ctlFundamentalFields = New ObroVel.ctlFundamentalFieldCombo()
        Me.chkUsePercentage = New System.Windows.Forms.CheckBox()
        Me.chkInstantRuleUpdate = New System.Windows.Forms.CheckBox()
        Me.lblPercentage1 = New System.Windows.Forms.Label()
        Me.lblPercentage2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'optRangeBoth
        '
        Me.optRangeBoth.Checked = True
        Me.optRangeBoth.Location = New System.Drawing.Point(2, 76)
        Me.optRangeBoth.Name = "optRangeBoth"
        Me.optRangeBoth.Size = New System.Drawing.Size(68, 24)
        Me.optRangeBoth.TabIndex = 2
        Me.optRangeBoth.TabStop = True
        Me.optRangeBoth.Text = "Range"
        '
        'optRangeUpper
        '
        Me.optRangeUpper.Location = New System.Drawing.Point(2, 100)
        Me.optRangeUpper.Name = "optRangeUpper"
        Me.optRangeUpper.Size = New System.Drawing.Size(68, 24)
        Me.optRangeUpper.TabIndex = 2
        Me.optRangeUpper.Text = "Below"
        '
        'optRangeLower
        '
        Me.optRangeLower.Location = New System.Drawing.Point(2, 124)
        Me.optRangeLower.Name = "optRangeLower"
        Me.optRangeLower.Size = New System.Drawing.Size(68, 20)
        Me.optRangeLower.TabIndex = 2
        Me.optRangeLower.Text = "Above"
        '
        'txtUpperValue
        '
        Me.txtUpperValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUpperValue.Location = New System.Drawing.Point(70, 100)
        Me.txtUpperValue.Name = "txtUpperValue"
        Me.txtUpperValue.Size = New System.Drawing.Size(70, 20)
        Me.txtUpperValue.TabIndex = 3
        Me.txtUpperValue.Text = ""
        '
        'txtLowerValue
        '
        Me.txtLowerValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLowerValue.Location = New System.Drawing.Point(70, 124)
        Me.txtLowerValue.Name = "txtLowerValue"
        Me.txtLowerValue.Size = New System.Drawing.Size(70, 20)
        Me.txtLowerValue.TabIndex = 4
        Me.txtLowerValue.Text = ""
        '
        'ctlRangeFinderTool
        '
        Me.ctlRangeFinderTool.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlRangeFinderTool.GraphicOpacity = CType(255, Short)
        Me.ctlRangeFinderTool.Location = New System.Drawing.Point(174, 0)
        Me.ctlRangeFinderTool.Multiplier = 1
        Me.ctlRangeFinderTool.Name = "ctlRangeFinderTool"
        Me.ctlRangeFinderTool.Precision = 0
        Me.ctlRangeFinderTool.RangeColor = System.Drawing.Color.LightSteelBlue
        Me.ctlRangeFinderTool.RangeLowerBarColor = System.Drawing.Color.DarkSlateBlue
        Me.ctlRangeFinderTool.RangeType = enuRangeType.enuBothUpperandLower
        Me.ctlRangeFinderTool.RangeUpperBarColor = System.Drawing.Color.DarkSlateBlue
        Me.ctlRangeFinderTool.Size = New System.Drawing.Size(132, 196)
        Me.ctlRangeFinderTool.TabIndex = 0
        Me.ctlRangeFinderTool.TabStop = False
        Me.ctlRangeFinderTool.ValueLowerSlider = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ctlRangeFinderTool.ValueUpperSlider = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'lblSelectItem
        '
        Me.lblSelectItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectItem.Location = New System.Drawing.Point(2, 12)
        Me.lblSelectItem.Name = "lblSelectItem"
        Me.lblSelectItem.Size = New System.Drawing.Size(68, 16)
        Me.lblSelectItem.TabIndex = 11
        Me.lblSelectItem.Text = "Select Item:"
        '
        'ctlFundamentalFields
        '
        Me.ctlFundamentalFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlFundamentalFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ctlFundamentalFields.Location = New System.Drawing.Point(4, 28)
        Me.ctlFundamentalFields.Name = "ctlFundamentalFields"
        Me.ctlFundamentalFields.Size = New System.Drawing.Size(136, 21)
        Me.ctlFundamentalFields.Sorted = True
        Me.ctlFundamentalFields.TabIndex = 0
        '
        'chkUsePercentage
        '
        Me.chkUsePercentage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUsePercentage.Location = New System.Drawing.Point(4, 176)
        Me.chkUsePercentage.Name = "chkUsePercentage"
        Me.chkUsePercentage.Size = New System.Drawing.Size(136, 16)
        Me.chkUsePercentage.TabIndex = 12
        Me.chkUsePercentage.Text = "Use Percentages"
        '
        'chkInstantRuleUpdate
        '
        Me.chkInstantRuleUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkInstantRuleUpdate.Checked = True
        Me.chkInstantRuleUpdate.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInstantRuleUpdate.Location = New System.Drawing.Point(4, 156)
        Me.chkInstantRuleUpdate.Name = "chkInstantRuleUpdate"
        Me.chkInstantRuleUpdate.Size = New System.Drawing.Size(136, 16)
        Me.chkInstantRuleUpdate.TabIndex = 13
        Me.chkInstantRuleUpdate.Text = "Instant Rule Update"
        '
        'lblPercentage1
        '
        Me.lblPercentage1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPercentage1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentage1.ForeColor = System.Drawing.Color.Red
        Me.lblPercentage1.Location = New System.Drawing.Point(140, 104)
        Me.lblPercentage1.Name = "lblPercentage1"
        Me.lblPercentage1.Size = New System.Drawing.Size(16, 16)
        Me.lblPercentage1.TabIndex = 14
        Me.lblPercentage1.Text = "%"
        Me.lblPercentage1.Visible = False
        '
        'lblPercentage2
        '
        Me.lblPercentage2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPercentage2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPercentage2.ForeColor = System.Drawing.Color.Red
        Me.lblPercentage2.Location = New System.Drawing.Point(140, 128)
        Me.lblPercentage2.Name = "lblPercentage2"
        Me.lblPercentage2.Size = New System.Drawing.Size(16, 16)
        Me.lblPercentage2.TabIndex = 15
        Me.lblPercentage2.Text = "%"
        Me.lblPercentage2.Visible = False
        '
        'ctlFundamentalRange
        '
        Me.Controls.Add(Me.lblPercentage2)
        Me.Controls.Add(Me.chkInstantRuleUpdate)
        Me.Controls.Add(Me.chkUsePercentage)
        Me.Controls.Add(Me.ctlFundamentalFields)
        Me.Controls.Add(Me.optRangeBoth)
        Me.Controls.Add(Me.optRangeUpper)
        Me.Controls.Add(Me.optRangeLower)
        Me.Controls.Add(Me.txtLowerValue)
        Me.Controls.Add(Me.ctlRangeFinderTool)
        Me.Controls.Add(Me.lblSelectItem)
        Me.Controls.Add(Me.lblPercentage1)
        Me.Controls.Add(Me.txtUpperValue)
        Me.Name = "ctlFundamentalRange"
        Me.Size = New System.Drawing.Size(308, 196)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ttFundamentalField As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents optRangeBoth As System.Windows.Forms.RadioButton
    Friend WithEvents optRangeUpper As System.Windows.Forms.RadioButton
    Friend WithEvents optRangeLower As System.Windows.Forms.RadioButton
    Friend WithEvents txtUpperValue As System.Windows.Forms.TextBox
    Friend WithEvents txtLowerValue As System.Windows.Forms.TextBox
    Friend WithEvents ctlRangeFinderTool As ObroVel.ctlRangeFinder
    Friend WithEvents ctlFundamentalFields As ObroVel.ctlFundamentalFieldCombo
    Friend WithEvents lblSelectItem As System.Windows.Forms.Label
    Friend WithEvents chkUsePercentage As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstantRuleUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblPercentage1 As System.Windows.Forms.Label
    Friend WithEvents lblPercentage2 As System.Windows.Forms.Label

End Class
