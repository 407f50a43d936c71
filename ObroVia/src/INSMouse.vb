Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' The program's mouse cursor (modMain.goMouse): Busy shows the wait cursor until the matching
''' Done; Reset ends every pending Busy. Dragging and DropSupported tell the drag state.
''' </summary>
<Guid(INSMouseGUID)> _
Public Interface INSMouse
    Sub Busy()
    Sub Done()
    Sub Reset()
    Property Dragging() As Boolean
    Property DropSupported() As Boolean
End Interface
