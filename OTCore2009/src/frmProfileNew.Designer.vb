<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfileNew
    Inherits ObroVia.frmBase

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.lblProfileName = New System.Windows.Forms.Label
        Me.txtProfileName = New System.Windows.Forms.TextBox
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.fraProfileMode = New System.Windows.Forms.GroupBox
        Me.optTest = New System.Windows.Forms.RadioButton
        Me.optRT = New System.Windows.Forms.RadioButton
        Me.optEOD = New System.Windows.Forms.RadioButton
        Me.fraProfileType = New System.Windows.Forms.GroupBox
        Me.optFutures = New System.Windows.Forms.RadioButton
        Me.optFunds = New System.Windows.Forms.RadioButton
        Me.optStocks = New System.Windows.Forms.RadioButton
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraProfileMode.SuspendLayout()
        Me.fraProfileType.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProfileName
        '
        Me.lblProfileName.Location = New System.Drawing.Point(7, 12)
        Me.lblProfileName.Name = "lblProfileName"
        Me.lblProfileName.Size = New System.Drawing.Size(105, 20)
        Me.lblProfileName.TabIndex = 0
        Me.lblProfileName.Text = "Profile Name:"
        '
        'txtProfileName
        '
        Me.txtProfileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProfileName.Location = New System.Drawing.Point(118, 9)
        Me.txtProfileName.Name = "txtProfileName"
        Me.txtProfileName.Size = New System.Drawing.Size(212, 20)
        Me.txtProfileName.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(7, 37)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(105, 20)
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(118, 35)
        Me.txtDescription.MaxLength = 1000
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(212, 64)
        Me.txtDescription.TabIndex = 3
        '
        'fraProfileMode
        '
        Me.fraProfileMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraProfileMode.Controls.Add(Me.optTest)
        Me.fraProfileMode.Controls.Add(Me.optRT)
        Me.fraProfileMode.Controls.Add(Me.optEOD)
        Me.fraProfileMode.Location = New System.Drawing.Point(6, 104)
        Me.fraProfileMode.Name = "fraProfileMode"
        Me.fraProfileMode.Size = New System.Drawing.Size(324, 42)
        Me.fraProfileMode.TabIndex = 4
        Me.fraProfileMode.TabStop = False
        Me.fraProfileMode.Text = "Profile Mode:"
        '
        'optTest
        '
        Me.optTest.AutoSize = True
        Me.optTest.Location = New System.Drawing.Point(236, 17)
        Me.optTest.Name = "optTest"
        Me.optTest.Size = New System.Drawing.Size(46, 17)
        Me.optTest.TabIndex = 2
        Me.optTest.Text = "Test"
        Me.optTest.UseVisualStyleBackColor = True
        '
        'optRT
        '
        Me.optRT.AutoSize = True
        Me.optRT.Location = New System.Drawing.Point(112, 17)
        Me.optRT.Name = "optRT"
        Me.optRT.Size = New System.Drawing.Size(73, 17)
        Me.optRT.TabIndex = 1
        Me.optRT.Text = "Real Time"
        Me.optRT.UseVisualStyleBackColor = True
        '
        'optEOD
        '
        Me.optEOD.AutoSize = True
        Me.optEOD.Checked = True
        Me.optEOD.Location = New System.Drawing.Point(11, 17)
        Me.optEOD.Name = "optEOD"
        Me.optEOD.Size = New System.Drawing.Size(78, 17)
        Me.optEOD.TabIndex = 0
        Me.optEOD.TabStop = True
        Me.optEOD.Text = "End-of-Day"
        Me.optEOD.UseVisualStyleBackColor = True
        '
        'fraProfileType
        '
        Me.fraProfileType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraProfileType.Controls.Add(Me.optFutures)
        Me.fraProfileType.Controls.Add(Me.optFunds)
        Me.fraProfileType.Controls.Add(Me.optStocks)
        Me.fraProfileType.Location = New System.Drawing.Point(6, 152)
        Me.fraProfileType.Name = "fraProfileType"
        Me.fraProfileType.Size = New System.Drawing.Size(324, 42)
        Me.fraProfileType.TabIndex = 5
        Me.fraProfileType.TabStop = False
        Me.fraProfileType.Text = "Profile Type:"
        '
        'optFutures
        '
        Me.optFutures.AutoSize = True
        Me.optFutures.Location = New System.Drawing.Point(236, 19)
        Me.optFutures.Name = "optFutures"
        Me.optFutures.Size = New System.Drawing.Size(60, 17)
        Me.optFutures.TabIndex = 3
        Me.optFutures.Text = "Futures"
        Me.optFutures.UseVisualStyleBackColor = True
        '
        'optFunds
        '
        Me.optFunds.AutoSize = True
        Me.optFunds.Location = New System.Drawing.Point(112, 19)
        Me.optFunds.Name = "optFunds"
        Me.optFunds.Size = New System.Drawing.Size(89, 17)
        Me.optFunds.TabIndex = 2
        Me.optFunds.Text = "Mutual Funds"
        Me.optFunds.UseVisualStyleBackColor = True
        '
        'optStocks
        '
        Me.optStocks.AutoSize = True
        Me.optStocks.Checked = True
        Me.optStocks.Location = New System.Drawing.Point(11, 19)
        Me.optStocks.Name = "optStocks"
        Me.optStocks.Size = New System.Drawing.Size(58, 17)
        Me.optStocks.TabIndex = 1
        Me.optStocks.TabStop = True
        Me.optStocks.Text = "Stocks"
        Me.optStocks.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(256, 200)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(74, 28)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(176, 200)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 28)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'frmProfileNew
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(335, 234)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraProfileType)
        Me.Controls.Add(Me.fraProfileMode)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtProfileName)
        Me.Controls.Add(Me.lblProfileName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProfileNew"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
        Me.Text = "New Profile"
        Me.TopMost = True
        Me.fraProfileMode.ResumeLayout(False)
        Me.fraProfileMode.PerformLayout()
        Me.fraProfileType.ResumeLayout(False)
        Me.fraProfileType.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProfileName As System.Windows.Forms.Label
    Friend WithEvents txtProfileName As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents fraProfileMode As System.Windows.Forms.GroupBox
    Friend WithEvents fraProfileType As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents optTest As System.Windows.Forms.RadioButton
    Friend WithEvents optRT As System.Windows.Forms.RadioButton
    Friend WithEvents optEOD As System.Windows.Forms.RadioButton
    Friend WithEvents optFunds As System.Windows.Forms.RadioButton
    Friend WithEvents optStocks As System.Windows.Forms.RadioButton
    Friend WithEvents optFutures As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
