''' <summary>
''' Shared constants for the engine: string keys identifying broker modes, and signal-alert bit
''' flags whose five single-bit values (1, 2, 4, 8, 16) sum to 31, so And with the mask keeps
''' exactly those flags.
''' </summary>
Module modBrokerageEngine

    Friend Const PAPER_BROKER As String = "Paper"
    Friend Const SIMULATION_BROKER As String = "Simulation"
    Friend Const LAB_PAPER_BROKER As String = "Paper-LabMode"
    Friend Const GAME_PAPER_BROKER As String = "Paper-GameMode"
    Friend Const NIRVANA_BROKER As String = "Nirvana"
    Friend Const MB_TRADING As String = "MB Trading"
    Friend Const INTERACTIVE_BROKERS As String = "Interactive Brokers"

    Friend Const SIG_ALERT_MASK As Integer = 31
    Friend Const SIG_ALERT_PENDING As Integer = 16
    Friend Const SIG_ALERT_ENTRY As Integer = 1
    Friend Const SIG_ALERT_REINFORCED As Integer = 2
    Friend Const SIG_ALERT_PENINGEXIT As Integer = 4
    Friend Const SIG_ALERT_SIGEXIT As Integer = 8

End Module
