Option Strict Off
Option Explicit On

''' <summary>
''' The charts' drawn objects, held as goGraphicalObjects (modMain); nothing in the files calls on
''' them yet.
''' </summary>
<ComClass(CGraphicalObjectsClassId, CGraphicalObjectsInterfaceId)> _
Public Class CGraphicalObjects

End Class
