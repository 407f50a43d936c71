Option Strict Off
Option Explicit On

''' <summary>
''' Globals that every part reads.
''' </summary>
Public Module modMain

    ''' <summary>
    ''' Set while the program is tested automatically: nothing waits for the user then.
    ''' </summary>
    Public gbAutoTesting As Boolean

    ''' <summary>
    ''' The program's busy cursor and drag state; the start sets it.
    ''' </summary>
    Public goMouse As INSMouse

    ''' <summary>
    ''' How long internet requests may take (CGlobals.InternetTimeOut reads and writes it).
    ''' </summary>
    Public gnInternetTimeOut As Integer

    ''' <summary>
    ''' The running process's status text and its message pump, for code that waits.
    ''' </summary>
    Public goProcess As New CProcessStatus

End Module
