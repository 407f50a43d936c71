<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeProcessorClient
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTradeProcessorClient))
        Me.lblURI = New System.Windows.Forms.Label
        Me.txtIPAddress = New System.Windows.Forms.TextBox
        Me.txtPort = New System.Windows.Forms.TextBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraConnection = New System.Windows.Forms.GroupBox
        Me.lblSeconds = New System.Windows.Forms.Label
        Me.txtSendTimeout = New System.Windows.Forms.TextBox
        Me.lblSendTimeout = New System.Windows.Forms.Label
        Me.fraAccounts = New System.Windows.Forms.GroupBox
        Me.tdbSendTrades = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraConnection.SuspendLayout()
        Me.fraAccounts.SuspendLayout()
        CType(Me.tdbSendTrades, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblURI
        '
        Me.lblURI.AutoSize = True
        Me.lblURI.Location = New System.Drawing.Point(6, 24)
        Me.lblURI.Name = "lblURI"
        Me.lblURI.Size = New System.Drawing.Size(48, 13)
        Me.lblURI.TabIndex = 0
        Me.lblURI.Text = "Address:"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtIPAddress.Location = New System.Drawing.Point(83, 21)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(263, 20)
        Me.txtIPAddress.TabIndex = 1
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(83, 47)
        Me.txtPort.MaxLength = 5
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(60, 20)
        Me.txtPort.TabIndex = 3
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(7, 50)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(29, 13)
        Me.lblPort.TabIndex = 2
        Me.lblPort.Text = "Port:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(290, 218)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 26)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(216, 218)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 26)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'fraConnection
        '
        Me.fraConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraConnection.Controls.Add(Me.lblSeconds)
        Me.fraConnection.Controls.Add(Me.txtSendTimeout)
        Me.fraConnection.Controls.Add(Me.lblSendTimeout)
        Me.fraConnection.Controls.Add(Me.lblPort)
        Me.fraConnection.Controls.Add(Me.lblURI)
        Me.fraConnection.Controls.Add(Me.txtIPAddress)
        Me.fraConnection.Controls.Add(Me.txtPort)
        Me.fraConnection.Location = New System.Drawing.Point(4, 4)
        Me.fraConnection.Name = "fraConnection"
        Me.fraConnection.Size = New System.Drawing.Size(354, 100)
        Me.fraConnection.TabIndex = 0
        Me.fraConnection.TabStop = False
        Me.fraConnection.Text = "Trade Processor Connection Information"
        '
        'lblSeconds
        '
        Me.lblSeconds.AutoSize = True
        Me.lblSeconds.Location = New System.Drawing.Point(149, 76)
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(50, 13)
        Me.lblSeconds.TabIndex = 6
        Me.lblSeconds.Text = "seconds."
        '
        'txtSendTimeout
        '
        Me.txtSendTimeout.Location = New System.Drawing.Point(83, 73)
        Me.txtSendTimeout.MaxLength = 3
        Me.txtSendTimeout.Name = "txtSendTimeout"
        Me.txtSendTimeout.Size = New System.Drawing.Size(60, 20)
        Me.txtSendTimeout.TabIndex = 5
        '
        'lblSendTimeout
        '
        Me.lblSendTimeout.AutoSize = True
        Me.lblSendTimeout.Location = New System.Drawing.Point(7, 76)
        Me.lblSendTimeout.Name = "lblSendTimeout"
        Me.lblSendTimeout.Size = New System.Drawing.Size(48, 13)
        Me.lblSendTimeout.TabIndex = 4
        Me.lblSendTimeout.Text = "Timeout:"
        '
        'fraAccounts
        '
        Me.fraAccounts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraAccounts.Controls.Add(Me.tdbSendTrades)
        Me.fraAccounts.Location = New System.Drawing.Point(4, 108)
        Me.fraAccounts.Name = "fraAccounts"
        Me.fraAccounts.Size = New System.Drawing.Size(354, 104)
        Me.fraAccounts.TabIndex = 1
        Me.fraAccounts.TabStop = False
        Me.fraAccounts.Text = "Send Trades to TradeProcessor"
        '
        'tdbSendTrades
        '
        Me.tdbSendTrades.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbSendTrades.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbSendTrades.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbSendTrades.Images.Add(CType(resources.GetObject("tdbSendTrades.Images"), System.Drawing.Image))
        Me.tdbSendTrades.Location = New System.Drawing.Point(6, 16)
        Me.tdbSendTrades.Name = "tdbSendTrades"
        Me.tdbSendTrades.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbSendTrades.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbSendTrades.PreviewInfo.ZoomFactor = 75
        Me.tdbSendTrades.PrintInfo.PageSettings = CType(resources.GetObject("tdbSendTrades.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.tdbSendTrades.Size = New System.Drawing.Size(342, 82)
        Me.tdbSendTrades.TabIndex = 0
        Me.tdbSendTrades.Text = "C1TrueDBGrid1"
        Me.tdbSendTrades.PropBag = resources.GetString("tdbSendTrades.PropBag")
        '
        'frmTradeProcessorClient
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 247)
        Me.Controls.Add(Me.fraAccounts)
        Me.Controls.Add(Me.fraConnection)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Name = "frmTradeProcessorClient"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Trade Processor Settings"
        Me.fraConnection.ResumeLayout(False)
        Me.fraConnection.PerformLayout()
        Me.fraAccounts.ResumeLayout(False)
        CType(Me.tdbSendTrades, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblURI As System.Windows.Forms.Label
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents fraConnection As System.Windows.Forms.GroupBox
    Friend WithEvents fraAccounts As System.Windows.Forms.GroupBox
    Friend WithEvents tdbSendTrades As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents txtSendTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblSendTimeout As System.Windows.Forms.Label
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
End Class
