' Lets data-side code reach the user interface: it can retry a real-time login, show a message box
' and get the chosen button back as an Integer, write a log line, and switch animation on or off.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("2485D72B-F36B-49A3-AB9F-0F31E7261AA9")> Public Interface IOTUIDataServer

    Function RetryRTLogin(ByVal sMessage As String, ByVal sTitle As String, ByVal bModifySettings As Boolean) As Boolean

    Function ShowMsgBox(ByVal sPrompt As String, ByVal nButtons As Integer, ByVal sTitle As String) As Integer

    Sub Log(ByVal sMessage As String)

    Sub EnableAnimation(ByVal bEnabled As Boolean)

End Interface
