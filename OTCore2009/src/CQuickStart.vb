Option Strict Off
Option Explicit On

Imports BradaTia

''' <summary>
''' Help > Quick Start: opens the quick start guide of the Manuals folder.
''' </summary>
Public Class CQuickStart

    Public Const QUICKSTART_GUIDE As String = "\Manuals\QuickStart.pdf"

    Public Shared Sub DisplayQuickStart()
        HHCtrl.ShellExecute(0, "open", AppPath() & QUICKSTART_GUIDE, vbNullString, vbNullString, 1)
    End Sub

End Class
