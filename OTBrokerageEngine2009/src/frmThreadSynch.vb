Option Strict On
Option Explicit On

''' <summary>
''' A window that is never shown: the broker manager creates it on the program's thread, so that work
''' arriving on other threads (the trade copier's queue) is run there through Invoke.
''' </summary>
Friend Class frmThreadSynch
    Inherits Form

    Friend Sub New()
        ShowInTaskbar = False
        CreateHandle()
    End Sub

End Class
