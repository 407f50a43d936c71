Option Strict Off
Option Explicit On

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' OmniPilot's globals.
''' </summary>
Friend Module modMain

    ''' <summary>
    ''' The database and table of OmniPilot's settings (CIni).
    ''' </summary>
    Friend Const INI_DB As String = "OmniPilot.otd"
    Friend Const INI_TABLE As String = "INI"

    ''' <summary>
    ''' The program's executable (VersionCheck's PRODUCTEXENAME).
    ''' </summary>
    Private Const OT_PROCESS_NAME As String = "OT2009"

    ''' <summary>
    ''' The script compiler and runner.
    ''' </summary>
    Friend goIDE As CIDEOuterloop

    ''' <summary>
    ''' Script calls from OmniPilot's own window, and from the program's notifications.
    ''' </summary>
    Friend goScriptQueueControl As New CScriptQueue
    Friend goScriptQueueOTEvents As New CScriptQueue

    ''' <summary>
    ''' The program starting and closing.
    ''' </summary>
    Friend goOTEvents As New OTEvents

    ''' <summary>
    ''' While enabled, tells OmniPilot when the program ended without saying so.
    ''' </summary>
    Friend WithEvents goShutdownDetection As New System.Windows.Forms.Timer With {.Interval = 5000}

    Private Sub goShutdownDetection_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles goShutdownDetection.Tick
        If Process.GetProcessesByName(OT_PROCESS_NAME).Length = 0 Then
            goShutdownDetection.Enabled = False
            goOTEvents.RaiseOTClosing(Nothing, Nothing, Nothing, False)
        End If
    End Sub

End Module
