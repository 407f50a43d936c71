Option Strict On
Option Explicit On

''' <summary>
''' The pattern tool's library: where its errors are logged.
''' </summary>
Public Class CPatternToolLib

    ''' <summary>
    ''' Logs the errors to sLogFileName in the program's folder.
    ''' </summary>
    Public Sub InitError(ByVal sLogFileName As String)
        ObroVia.modOTError.InitError(BradaTia.AppPath(), sLogFileName)
    End Sub

End Class
