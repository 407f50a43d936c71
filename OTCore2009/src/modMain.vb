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

    ''' <summary>
    ''' The program's web service, created at the start: the user's login and logout, the
    ''' subscription check, the message center's new messages and the trade log.
    ''' </summary>
    Public goWebComm As OTWeb2009.CWebComm

End Module
