Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' A long process (a download) that can be cancelled while it runs.
''' </summary>
<Guid(IOTProcessV2GUID)> _
Public Interface IOTProcessV2
    Sub Cancel()
    Function ProcessIsPending() As Boolean
End Interface
