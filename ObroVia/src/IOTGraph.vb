' Contract for one chart object drawn on an IOTPicture. Initialize binds it to the picture, a
' graph manager and an IOTDP, and Draw renders a record range into a rectangle. The mouse, key,
' double-click and delete methods each return a Boolean to the caller. Properties and settings
' travel as untyped Object values, with properties keyed by Short ids.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("B1A53A11-0B73-4184-B978-9FB1872C87D2")>
Public Interface IOTGraph
    'Out
    Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As IOTDP)
    Sub Terminate()
    ''' <summary>
    ''' The rectangle is given on each call as an origin plus a width and height, and nStartRec and
    ''' nEndRec pick the records drawn.
    ''' </summary>
    Sub Draw(ByVal Ori_X As Single, ByVal Ori_Y As Single, ByVal Width As Single, ByVal Height As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
    'Let the objet know that the mouse button was pressed down
    'True= the mouse was 'pressed
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal Ori_X As Single, ByVal Ori_Y As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
    'Let the objet know that the mouse button began to move on the objet
    'True= the mouse was over the object
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal Ori_X As Single, ByVal Ori_Y As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
    Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal Ori_X As Single, ByVal Ori_Y As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
    ''' <summary>
    ''' MouseScroll receives only the origin, not the width and height the other pointer methods
    ''' get, plus a scroll direction and a Short key code.
    ''' </summary>
    Function MouseScroll(ByVal bScrollUp As Boolean, ByVal nKey As Short, ByVal fX As Single, ByVal fY As Single, ByVal Ori_X As Single, ByVal Ori_Y As Single) As Boolean
    'return False if the point is not in the graph
    Function DblClick(ByVal fX As Single, ByVal fY As Single, ByVal Ori_X As Single, ByVal Ori_Y As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
    Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean
    Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal Ori_X As Single, ByVal Ori_Y As Single, ByVal Width As Single, ByVal Height As Single) As Boolean
    Function DoSettings(ByVal oParent As Object) As Boolean
    Sub Refresh()

    ''' <summary>
    ''' IsOutdated takes a data object, a date range from dMinX to dMaxX, and two points.
    ''' </summary>
    Function IsOutdated(ByVal oDP As IOTDP, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fYy As Single) As Boolean

    ''' <summary>
    ''' Option Strict Off in this file lets callers use the returned Object late-bound without
    ''' casting.
    ''' </summary>
    Function GetProperties(ByVal nPropId As Short) As Object
    Sub SetProperties(ByVal nPropId As Short, ByVal oValue As Object)

    'Info
    ReadOnly Property Type() As enuGraphType
    Property GraphScale() As Integer
    ReadOnly Property Dirty() As Boolean
    Property Selected() As Boolean
    Property DataObject() As IOTDP
    ReadOnly Property PictureObject() As IOTPicture

    'Old properties
    Function GetSettings() As Object
    Sub SetSettings(ByVal oValue As Object)

    ReadOnly Property IsEmpty() As Boolean

    Function GetTag() As Object
    Sub SetTag(ByVal oValue As Object)

    Overloads ReadOnly Property Name() As String
    Overloads Sub Move(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)

End Interface
