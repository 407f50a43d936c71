Option Strict Off
Option Explicit On

''' <summary>
''' A toolpad picture box of the toolbar windows (modMain.gaoPicToolPad).
''' </summary>
Public Interface INSToolPad
End Interface
