' Declares the Win32 TrackMouseEvent call with its structure and flag constants. It also declares
' two native routines in a utility DLL that convert between an Integer timestamp and separate date
' and time parts.
Option Strict Off
Option Explicit On
Public Module modDLLs
    Public Declare Function TrackMouseEvent Lib "user32" (ByRef tEventTrack As tTRACKMOUSEEVENT) As Integer
    
    Public Structure tTRACKMOUSEEVENT
        Public cbSize As Integer
        Public dwFlags As Integer
        Public hWnd As Integer
        Public dwHoverTime As Integer
    End Structure
    
    
    Public Const TME_HOVER As Integer = &H1
    Public Const TME_LEAVE As Integer = &H2
    Public Const TME_QUERY As Integer = &H40000000
    Public Const TME_CANCEL As Integer = &H80000000
    Public Const HOVER_DEFAULT As Integer = &HFFFFFFFF
    
    ''' <summary>
    ''' This routine is exposed under a different name than its export. The day argument comes
    ''' before the month, here and in ConvertDateToInteger.
    ''' </summary>
    Friend Declare Sub ConvertIntegerToDate Lib "Dlls\OTUtil2009.dll" Alias "ConvertLongToDate" (ByVal lTime As Integer, ByRef year As Short, ByRef mday As Short, ByRef month As Short, ByRef hour As Short, ByRef minute As Short, ByRef second As Short)
    Friend Declare Function ConvertDateToInteger Lib "Dlls\OTUtil2009.dll" Alias "ConvertDateToLong" (ByVal year As Short, ByVal mday As Short, ByVal month As Short, ByVal hour As Short, ByVal minute As Short, ByVal second As Short) As Integer

End Module
