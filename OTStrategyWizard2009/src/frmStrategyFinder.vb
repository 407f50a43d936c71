' Designer-generated partial declaration of a form derived from ObroVia.frmBase, holding its
' controls, file and color dialogs, and the engine objects and settings its other code works with;
' the constructor builds the controls and Dispose releases them.
Imports OTStrategyWizard2009.PrivateFunctions
Imports BradaTia.frmPlay.PlayScenarios
Imports ObroVia.PortfolioSimulator
Imports ObroVia.TypeLibrary

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmStrategyFinder
  Inherits ObroVia.frmBase

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' WithEvents lets Handles clauses attach event handlers to these controls; each stays Nothing
  ''' until InitializeComponent assigns it.
  ''' </summary>
  Friend WithEvents cmbStyle As System.Windows.Forms.ComboBox
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents lbl3dColor2 As System.Windows.Forms.Label
  Friend WithEvents cmd3DColor2 As System.Windows.Forms.Button
  Friend WithEvents lbl3dColor1 As System.Windows.Forms.Label
  Friend WithEvents cmd3DColor1 As System.Windows.Forms.Button
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
  Friend WithEvents cmdLoad As System.Windows.Forms.Button
  Friend WithEvents cmdSaveAs As System.Windows.Forms.Button
  Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripMenuItem

  Private Const HOLEVALUE As Single = -123456

  Private moExperiment As CExperiment
  Private moStrategyMgr As OTVotingEngine2009.CStrategyManager
  Private moOTWalkforward As ObroVia.IOTWalkForward
  Private moOTSignalWatch As ObroVia.IOTSignalWatch

  Private mtSettings As ObroVia.TypeAnalyzeSettings
  Private mdvStatistics As DataView

  ''' <summary>
  ''' The debugger steps over this constructor; InitializeComponent must run first so no control is
  ''' used before it exists.
  ''' </summary>
  <System.Diagnostics.DebuggerNonUserCode()> _
  Public Sub New()
    InitializeComponent()
  End Sub

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Only an explicit Dispose call (disposing True) frees the container, and a form with no
    ' container-based components leaves it Nothing.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    ' The base form is released last, after its child components.
    MyBase.Dispose(disposing)
  End Sub

End Class
