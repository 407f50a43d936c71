Partial Class frmStrategyMain
    Inherits ObroVia.frmBase

    Friend WithEvents cmdProbeBack As System.Windows.Forms.Button
    Friend WithEvents lblctlBlockSystemTesting As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockPerformance As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockVoting As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockOrders As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockConfirmation As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockGASignals As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockScoring As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockARM2R2 As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockFilters As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockARM2R3 As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockTradePlans As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockNSP31 As System.Windows.Forms.Label
    Friend WithEvents lblctlBlockNSP33 As System.Windows.Forms.Label
End Class
