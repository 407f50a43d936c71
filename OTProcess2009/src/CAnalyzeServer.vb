Option Strict Off
Option Explicit On

''' <summary>
''' The analysis server the program holds as goAnalyzeServer (modMain); nothing in the files calls
''' on it yet.
''' </summary>
<ComClass(CAnalyzeServerClassID, CAnalyzeServerInterfaceID)> _
Public Class CAnalyzeServer

End Class
