<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeProcessorAddUser
    Inherits ObroVia.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCustNum = New System.Windows.Forms.Label
        Me.txtCustNum = New System.Windows.Forms.TextBox
        Me.txtAccountValue = New System.Windows.Forms.TextBox
        Me.lblAccountValue = New System.Windows.Forms.Label
        Me.txtAllocation = New System.Windows.Forms.TextBox
        Me.lblAllocation = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkFutures = New System.Windows.Forms.CheckBox
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.chkStocks = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblCustNum
        '
        Me.lblCustNum.AutoSize = True
        Me.lblCustNum.Location = New System.Drawing.Point(12, 15)
        Me.lblCustNum.Name = "lblCustNum"
        Me.lblCustNum.Size = New System.Drawing.Size(94, 13)
        Me.lblCustNum.TabIndex = 0
        Me.lblCustNum.Text = "Customer Number:"
        '
        'txtCustNum
        '
        Me.txtCustNum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCustNum.Location = New System.Drawing.Point(142, 12)
        Me.txtCustNum.MaxLength = 7
        Me.txtCustNum.Name = "txtCustNum"
        Me.txtCustNum.Size = New System.Drawing.Size(67, 20)
        Me.txtCustNum.TabIndex = 1
        '
        'txtAccountValue
        '
        Me.txtAccountValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAccountValue.Location = New System.Drawing.Point(142, 64)
        Me.txtAccountValue.MaxLength = 10
        Me.txtAccountValue.Name = "txtAccountValue"
        Me.txtAccountValue.Size = New System.Drawing.Size(157, 20)
        Me.txtAccountValue.TabIndex = 5
        Me.txtAccountValue.Text = "100000"
        '
        'lblAccountValue
        '
        Me.lblAccountValue.AutoSize = True
        Me.lblAccountValue.Location = New System.Drawing.Point(12, 67)
        Me.lblAccountValue.Name = "lblAccountValue"
        Me.lblAccountValue.Size = New System.Drawing.Size(109, 13)
        Me.lblAccountValue.TabIndex = 4
        Me.lblAccountValue.Text = "Client Account Value:"
        '
        'txtAllocation
        '
        Me.txtAllocation.Location = New System.Drawing.Point(142, 90)
        Me.txtAllocation.MaxLength = 4
        Me.txtAllocation.Name = "txtAllocation"
        Me.txtAllocation.Size = New System.Drawing.Size(67, 20)
        Me.txtAllocation.TabIndex = 7
        Me.txtAllocation.Text = "25"
        '
        'lblAllocation
        '
        Me.lblAllocation.AutoSize = True
        Me.lblAllocation.Location = New System.Drawing.Point(12, 93)
        Me.lblAllocation.Name = "lblAllocation"
        Me.lblAllocation.Size = New System.Drawing.Size(56, 13)
        Me.lblAllocation.TabIndex = 6
        Me.lblAllocation.Text = "Allocation:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(215, 93)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "%"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(223, 181)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(76, 25)
        Me.cmdOK.TabIndex = 11
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(141, 181)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(76, 25)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkFutures
        '
        Me.chkFutures.AutoSize = True
        Me.chkFutures.Location = New System.Drawing.Point(15, 148)
        Me.chkFutures.Name = "chkFutures"
        Me.chkFutures.Size = New System.Drawing.Size(225, 17)
        Me.chkFutures.TabIndex = 9
        Me.chkFutures.Text = "Authorized to trade Futures/Forex/Options"
        Me.chkFutures.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(142, 38)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(157, 20)
        Me.txtName.TabIndex = 3
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 41)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(38, 13)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Name:"
        '
        'chkStocks
        '
        Me.chkStocks.AutoSize = True
        Me.chkStocks.Location = New System.Drawing.Point(15, 125)
        Me.chkStocks.Name = "chkStocks"
        Me.chkStocks.Size = New System.Drawing.Size(151, 17)
        Me.chkStocks.TabIndex = 12
        Me.chkStocks.Text = "Authorized to trade Stocks"
        Me.chkStocks.UseVisualStyleBackColor = True
        '
        'frmTradeProcessorAddUser
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(304, 209)
        Me.Controls.Add(Me.chkStocks)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.chkFutures)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtAllocation)
        Me.Controls.Add(Me.lblAllocation)
        Me.Controls.Add(Me.txtAccountValue)
        Me.Controls.Add(Me.lblAccountValue)
        Me.Controls.Add(Me.txtCustNum)
        Me.Controls.Add(Me.lblCustNum)
        Me.Name = "frmTradeProcessorAddUser"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Add User"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCustNum As System.Windows.Forms.Label
    Friend WithEvents txtCustNum As System.Windows.Forms.TextBox
    Friend WithEvents txtAccountValue As System.Windows.Forms.TextBox
    Friend WithEvents lblAccountValue As System.Windows.Forms.Label
    Friend WithEvents txtAllocation As System.Windows.Forms.TextBox
    Friend WithEvents lblAllocation As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkFutures As System.Windows.Forms.CheckBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents chkStocks As System.Windows.Forms.CheckBox
End Class
