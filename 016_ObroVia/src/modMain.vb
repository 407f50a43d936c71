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

End Module
