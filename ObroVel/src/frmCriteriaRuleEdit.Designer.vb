<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCriteriaRuleEdit
    Inherits ObroVia.frmBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents optLocalCopy As System.Windows.Forms.RadioButton
    Friend WithEvents optEditGlobal As System.Windows.Forms.RadioButton
    Friend WithEvents optReplace As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCriteriaRuleEdit))
        Me.optLocalCopy = New System.Windows.Forms.RadioButton
        Me.optEditGlobal = New System.Windows.Forms.RadioButton
        Me.optReplace = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'optLocalCopy
        '
        Me.optLocalCopy.Checked = True
        Me.optLocalCopy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLocalCopy.Location = New System.Drawing.Point(12, 48)
        Me.optLocalCopy.Name = "optLocalCopy"
        Me.optLocalCopy.Size = New System.Drawing.Size(144, 24)
        Me.optLocalCopy.TabIndex = 0
        Me.optLocalCopy.TabStop = True
        Me.optLocalCopy.Text = "Edit Local Copy Only"
        '
        'optEditGlobal
        '
        Me.optEditGlobal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEditGlobal.Location = New System.Drawing.Point(12, 80)
        Me.optEditGlobal.Name = "optEditGlobal"
        Me.optEditGlobal.Size = New System.Drawing.Size(180, 24)
        Me.optEditGlobal.TabIndex = 1
        Me.optEditGlobal.Text = "Edit Global Library Function"
        '
        'optReplace
        '
        Me.optReplace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optReplace.Location = New System.Drawing.Point(12, 112)
        Me.optReplace.Name = "optReplace"
        Me.optReplace.Size = New System.Drawing.Size(236, 24)
        Me.optReplace.TabIndex = 2
        Me.optReplace.Text = "Replace with Different Library Function"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Choose a method to edit the selected Criteria Rule:"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(104, 152)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(184, 152)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'frmCriteriaRuleEdit
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(264, 177)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optReplace)
        Me.Controls.Add(Me.optEditGlobal)
        Me.Controls.Add(Me.optLocalCopy)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCriteriaRuleEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Edit Criteria Library Rule"
        Me.ResumeLayout(False)

    End Sub

End Class
