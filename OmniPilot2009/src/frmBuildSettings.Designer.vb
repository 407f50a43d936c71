<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmBuildSettings
    Inherits ObroVia.frmBase

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtRereferences As System.Windows.Forms.TextBox
    Friend WithEvents txtImports As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomReferences As System.Windows.Forms.Label
    Friend WithEvents lblCustomImports As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblCustomReferences = New System.Windows.Forms.Label
        Me.txtRereferences = New System.Windows.Forms.TextBox
        Me.txtImports = New System.Windows.Forms.TextBox
        Me.lblCustomImports = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblOptionStrict = New System.Windows.Forms.Label
        Me.cmbOptionStrict = New System.Windows.Forms.ComboBox
        Me.lblDefaultReferences = New System.Windows.Forms.Label
        Me.txtDefaultReferences = New System.Windows.Forms.TextBox
        Me.lblDefaultImports = New System.Windows.Forms.Label
        Me.txtDefaultImports = New System.Windows.Forms.TextBox
        Me.lblDebug = New System.Windows.Forms.Label
        Me.cmbDebug = New System.Windows.Forms.ComboBox
        Me.chkPrettyFormat = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(660, 371)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(584, 371)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'lblCustomReferences
        '
        Me.lblCustomReferences.Location = New System.Drawing.Point(4, 136)
        Me.lblCustomReferences.Name = "lblCustomReferences"
        Me.lblCustomReferences.Size = New System.Drawing.Size(136, 16)
        Me.lblCustomReferences.TabIndex = 2
        Me.lblCustomReferences.Text = "Custom References:"
        '
        'txtRereferences
        '
        Me.txtRereferences.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRereferences.Location = New System.Drawing.Point(4, 156)
        Me.txtRereferences.Multiline = True
        Me.txtRereferences.Name = "txtRereferences"
        Me.txtRereferences.Size = New System.Drawing.Size(724, 48)
        Me.txtRereferences.TabIndex = 3
        Me.txtRereferences.Text = ""
        '
        'txtImports
        '
        Me.txtImports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImports.Location = New System.Drawing.Point(4, 316)
        Me.txtImports.Multiline = True
        Me.txtImports.Name = "txtImports"
        Me.txtImports.Size = New System.Drawing.Size(724, 48)
        Me.txtImports.TabIndex = 4
        Me.txtImports.Text = ""
        '
        'lblCustomImports
        '
        Me.lblCustomImports.Location = New System.Drawing.Point(4, 296)
        Me.lblCustomImports.Name = "lblCustomImports"
        Me.lblCustomImports.Size = New System.Drawing.Size(136, 16)
        Me.lblCustomImports.TabIndex = 4
        Me.lblCustomImports.Text = "Custom Imports:"
        '
        'lblOptionStrict
        '
        Me.lblOptionStrict.Location = New System.Drawing.Point(4, 8)
        Me.lblOptionStrict.Name = "lblOptionStrict"
        Me.lblOptionStrict.Size = New System.Drawing.Size(104, 16)
        Me.lblOptionStrict.TabIndex = 6
        Me.lblOptionStrict.Text = "Option Strict:"
        '
        'cmbOptionStrict
        '
        Me.cmbOptionStrict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOptionStrict.Items.AddRange(New Object() {"Off", "On"})
        Me.cmbOptionStrict.Location = New System.Drawing.Point(140, 4)
        Me.cmbOptionStrict.Name = "cmbOptionStrict"
        Me.cmbOptionStrict.Size = New System.Drawing.Size(92, 21)
        Me.cmbOptionStrict.TabIndex = 0
        '
        'lblDefaultReferences
        '
        Me.lblDefaultReferences.Location = New System.Drawing.Point(4, 68)
        Me.lblDefaultReferences.Name = "lblDefaultReferences"
        Me.lblDefaultReferences.Size = New System.Drawing.Size(136, 16)
        Me.lblDefaultReferences.TabIndex = 8
        Me.lblDefaultReferences.Text = "Default References:"
        '
        'txtDefaultReferences
        '
        Me.txtDefaultReferences.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultReferences.Location = New System.Drawing.Point(4, 84)
        Me.txtDefaultReferences.Multiline = True
        Me.txtDefaultReferences.Name = "txtDefaultReferences"
        Me.txtDefaultReferences.ReadOnly = True
        Me.txtDefaultReferences.Size = New System.Drawing.Size(724, 48)
        Me.txtDefaultReferences.TabIndex = 9
        Me.txtDefaultReferences.Text = ""
        '
        'lblDefaultImports
        '
        Me.lblDefaultImports.Location = New System.Drawing.Point(4, 224)
        Me.lblDefaultImports.Name = "lblDefaultImports"
        Me.lblDefaultImports.Size = New System.Drawing.Size(136, 16)
        Me.lblDefaultImports.TabIndex = 10
        Me.lblDefaultImports.Text = "Default Imports:"
        '
        'txtDefaultImports
        '
        Me.txtDefaultImports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDefaultImports.Location = New System.Drawing.Point(4, 244)
        Me.txtDefaultImports.Multiline = True
        Me.txtDefaultImports.Name = "txtDefaultImports"
        Me.txtDefaultImports.ReadOnly = True
        Me.txtDefaultImports.Size = New System.Drawing.Size(724, 48)
        Me.txtDefaultImports.TabIndex = 11
        Me.txtDefaultImports.Text = ""
        '
        'lblDebug
        '
        Me.lblDebug.Location = New System.Drawing.Point(4, 32)
        Me.lblDebug.Name = "lblDebug"
        Me.lblDebug.Size = New System.Drawing.Size(124, 16)
        Me.lblDebug.TabIndex = 12
        Me.lblDebug.Text = "Debug/Release Build:"
        '
        'cmbDebug
        '
        Me.cmbDebug.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDebug.Items.AddRange(New Object() {"Debug", "Release"})
        Me.cmbDebug.Location = New System.Drawing.Point(140, 28)
        Me.cmbDebug.Name = "cmbDebug"
        Me.cmbDebug.Size = New System.Drawing.Size(92, 21)
        Me.cmbDebug.TabIndex = 1
        '
        'chkPrettyFormat
        '
        Me.chkPrettyFormat.Location = New System.Drawing.Point(292, 8)
        Me.chkPrettyFormat.Name = "chkPrettyFormat"
        Me.chkPrettyFormat.Size = New System.Drawing.Size(244, 16)
        Me.chkPrettyFormat.TabIndex = 2
        Me.chkPrettyFormat.Text = "Pretty listing (reformating) of code"
        '
        'frmBuildSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(732, 397)
        Me.Controls.Add(Me.chkPrettyFormat)
        Me.Controls.Add(Me.cmbDebug)
        Me.Controls.Add(Me.lblDebug)
        Me.Controls.Add(Me.txtDefaultImports)
        Me.Controls.Add(Me.txtDefaultReferences)
        Me.Controls.Add(Me.txtImports)
        Me.Controls.Add(Me.txtRereferences)
        Me.Controls.Add(Me.lblDefaultImports)
        Me.Controls.Add(Me.lblDefaultReferences)
        Me.Controls.Add(Me.cmbOptionStrict)
        Me.Controls.Add(Me.lblOptionStrict)
        Me.Controls.Add(Me.lblCustomImports)
        Me.Controls.Add(Me.lblCustomReferences)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.MinimumSize = New System.Drawing.Size(332, 424)
        Me.Name = "frmBuildSettings"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Compile Settings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblOptionStrict As System.Windows.Forms.Label
    Friend WithEvents lblDefaultReferences As System.Windows.Forms.Label
    Friend WithEvents txtDefaultReferences As System.Windows.Forms.TextBox
    Friend WithEvents lblDefaultImports As System.Windows.Forms.Label
    Friend WithEvents txtDefaultImports As System.Windows.Forms.TextBox
    Friend WithEvents cmbOptionStrict As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDebug As System.Windows.Forms.ComboBox
    Friend WithEvents lblDebug As System.Windows.Forms.Label
    Friend WithEvents chkPrettyFormat As System.Windows.Forms.CheckBox

End Class
