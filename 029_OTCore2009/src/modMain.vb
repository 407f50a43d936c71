Option Strict Off
Option Explicit On

''' <summary>
''' The main window's globals; the program's start sets them.
''' </summary>
Public Module modMain

    ''' <summary>
    ''' The licence object the main window's menus and profile dialogs ask.
    ''' </summary>
    Public goSecurity As BradaTia.CSecurity

End Module
