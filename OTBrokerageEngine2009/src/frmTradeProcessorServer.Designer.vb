<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeProcessorServer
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraUsers = New System.Windows.Forms.GroupBox
        Me.lvwUsers = New System.Windows.Forms.ListView
        Me.colCustNum = New System.Windows.Forms.ColumnHeader
        Me.colName = New System.Windows.Forms.ColumnHeader
        Me.colAccountSize = New System.Windows.Forms.ColumnHeader
        Me.colAllocation = New System.Windows.Forms.ColumnHeader
        Me.colStocks = New System.Windows.Forms.ColumnHeader
        Me.colFutures = New System.Windows.Forms.ColumnHeader
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.fraLog = New System.Windows.Forms.GroupBox
        Me.txtLog = New System.Windows.Forms.TextBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraUsers.SuspendLayout()
        Me.fraLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraUsers
        '
        Me.fraUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraUsers.Controls.Add(Me.lvwUsers)
        Me.fraUsers.Controls.Add(Me.cmdAdd)
        Me.fraUsers.Controls.Add(Me.cmdEdit)
        Me.fraUsers.Controls.Add(Me.cmdRemove)
        Me.fraUsers.Location = New System.Drawing.Point(6, 4)
        Me.fraUsers.Name = "fraUsers"
        Me.fraUsers.Size = New System.Drawing.Size(480, 180)
        Me.fraUsers.TabIndex = 0
        Me.fraUsers.TabStop = False
        Me.fraUsers.Text = "Users"
        '
        'lvwUsers
        '
        Me.lvwUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCustNum, Me.colName, Me.colAccountSize, Me.colAllocation, Me.colStocks, Me.colFutures})
        Me.lvwUsers.FullRowSelect = True
        Me.lvwUsers.HideSelection = False
        Me.lvwUsers.Location = New System.Drawing.Point(6, 16)
        Me.lvwUsers.MultiSelect = False
        Me.lvwUsers.Name = "lvwUsers"
        Me.lvwUsers.Size = New System.Drawing.Size(380, 156)
        Me.lvwUsers.TabIndex = 0
        Me.lvwUsers.View = System.Windows.Forms.View.Details
        '
        'colCustNum
        '
        Me.colCustNum.Text = "Customer #"
        Me.colCustNum.Width = 70
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 100
        '
        'colAccountSize
        '
        Me.colAccountSize.Text = "Account Value"
        Me.colAccountSize.Width = 80
        '
        'colAllocation
        '
        Me.colAllocation.Text = "Allocation %"
        Me.colAllocation.Width = 70
        '
        'colStocks
        '
        Me.colStocks.Text = "Stocks"
        Me.colStocks.Width = 45
        '
        'colFutures
        '
        Me.colFutures.Text = "Futures"
        Me.colFutures.Width = 45
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Location = New System.Drawing.Point(392, 16)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(80, 23)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "&Add..."
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Location = New System.Drawing.Point(392, 45)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(80, 23)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "&Edit..."
        '
        'cmdRemove
        '
        Me.cmdRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemove.Location = New System.Drawing.Point(392, 74)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(80, 23)
        Me.cmdRemove.TabIndex = 3
        Me.cmdRemove.Text = "&Remove"
        '
        'fraLog
        '
        Me.fraLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraLog.Controls.Add(Me.txtLog)
        Me.fraLog.Location = New System.Drawing.Point(6, 190)
        Me.fraLog.Name = "fraLog"
        Me.fraLog.Size = New System.Drawing.Size(480, 170)
        Me.fraLog.TabIndex = 1
        Me.fraLog.TabStop = False
        Me.fraLog.Text = "Log"
        '
        'txtLog
        '
        Me.txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.TabIndex = 0
        Me.txtLog.WordWrap = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(406, 366)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(80, 23)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Close"
        '
        'frmTradeProcessorServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(492, 395)
        Me.Controls.Add(Me.fraUsers)
        Me.Controls.Add(Me.fraLog)
        Me.Controls.Add(Me.cmdClose)
        Me.Name = "frmTradeProcessorServer"
        Me.Text = "Trade Processor Server"
        Me.fraUsers.ResumeLayout(False)
        Me.fraLog.ResumeLayout(False)
        Me.fraLog.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents fraUsers As System.Windows.Forms.GroupBox
    Friend WithEvents lvwUsers As System.Windows.Forms.ListView
    Friend WithEvents colCustNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAccountSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAllocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStocks As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFutures As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents fraLog As System.Windows.Forms.GroupBox
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
