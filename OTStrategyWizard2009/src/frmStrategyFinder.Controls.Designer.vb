Partial Class frmStrategyFinder
    Inherits ObroVia.frmBase

#Region "Windows Form Designer generated code "
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdPause As System.Windows.Forms.Button
    Friend WithEvents cmdRun As System.Windows.Forms.Button
    Friend WithEvents fraSearch As System.Windows.Forms.GroupBox
    Friend WithEvents optExhaustive As System.Windows.Forms.RadioButton
    Friend WithEvents optGA As System.Windows.Forms.RadioButton
    Friend WithEvents tdbStatistics As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents tabStrategyFinder As System.Windows.Forms.TabControl
    Friend WithEvents tabOutput As System.Windows.Forms.TabPage
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cmdCreateStrategy As System.Windows.Forms.Button
    Friend WithEvents sbMainStatus As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents tabSettings As System.Windows.Forms.TabPage
    Friend WithEvents fraOtherSettings As System.Windows.Forms.GroupBox
    Friend WithEvents cmbStrategy As System.Windows.Forms.ComboBox
    Friend WithEvents chkAppendToFile As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents lblOuputFile As System.Windows.Forms.Label
    Friend WithEvents lstExperiment As System.Windows.Forms.ListBox
    Friend WithEvents fraExperiment As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDeleteParam As System.Windows.Forms.Button
    Friend WithEvents cmdClear As System.Windows.Forms.Button
    Friend WithEvents cmdAddParam As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbTimeFrame As System.Windows.Forms.ComboBox
    Friend WithEvents cmdEditParam As System.Windows.Forms.Button
    Friend WithEvents tabGraph2D As System.Windows.Forms.TabPage
    Friend WithEvents cmbParam1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblParam1 As System.Windows.Forms.Label
    Friend WithEvents cmbOutput As System.Windows.Forms.ComboBox
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents cmbPortfolioSimulation As System.Windows.Forms.ComboBox
    Friend WithEvents fraOutputStatistics As System.Windows.Forms.GroupBox
    Friend WithEvents optPortfolioSimulation As System.Windows.Forms.RadioButton
    Friend WithEvents optPerformanceStats As System.Windows.Forms.RadioButton
    Friend WithEvents cmdConfigureGrid As System.Windows.Forms.Button
    Friend WithEvents cmbShape As System.Windows.Forms.ComboBox
    Friend WithEvents c1cOutput2D As C1.Win.C1Chart.C1Chart
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbSize As System.Windows.Forms.ComboBox
    Friend WithEvents chkDisplayAvg As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOpenFolder As System.Windows.Forms.Button
    Friend WithEvents tabGraph3D As System.Windows.Forms.TabPage
    Friend WithEvents cmb3DParam2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmb3DOutput As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmb3DParam1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents vscZAxis As System.Windows.Forms.VScrollBar
    Friend WithEvents hscRotate As System.Windows.Forms.HScrollBar
    Friend WithEvents c1cOutput3D As C1.Win.C1Chart3D.C1Chart3D
#End Region 
End Class
