Option Strict Off
Option Explicit On

''' <summary>
''' The licence state that the version check keeps in goSecurity. Nothing here reads a member of it.
''' </summary>
Public Class CSecurityEx

End Class
