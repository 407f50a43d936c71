Option Strict Off
Option Explicit On

Imports BradaTia

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

Friend Module modMain

    ''' <summary>
    ''' The licence object: the trade copier's client and server, and PRO, are authorized through it.
    ''' </summary>
    Friend goSecurity As New CSecurity

End Module
