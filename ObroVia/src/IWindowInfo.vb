' Exposes a window's handle and its position and size, and repositions it through MoveIt.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("6B32DDE9-2935-401A-88ED-E44E4CAC090E")> _
Public Interface IWindowInfo
    ReadOnly Property Handle() As Integer
    ReadOnly Property Left() As Integer
    ReadOnly Property Top() As Integer
    ReadOnly Property Width() As Integer
    ReadOnly Property Height() As Integer
    ''' <summary>
    ''' Arguments come in the order left, top, width, height, matching the four read-only
    ''' properties.
    ''' </summary>
    Sub MoveIt(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
End Interface
