Option Strict Off
Option Explicit On

''' <summary>
''' The remote toolbar window (modMain.gfrmTBRemote).
''' </summary>
Friend Class frmTBRemote
    Inherits ObroVia.frmBase
End Class
