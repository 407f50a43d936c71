Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' What the main window offers about the running process: its status bar and cancelling it.
''' </summary>
<Guid(IOTProcessStatusGUID)> _
Public Interface IOTProcessStatus
    Property sbStatusVisible() As Boolean
    Sub CancelProcess()
End Interface
