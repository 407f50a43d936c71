Option Strict Off
Option Explicit On

''' <summary>
''' The script language library.
''' </summary>
Public Class CLanguageLib

  ''' <summary>
  ''' Plug-in indicators the scripts can call: indicator name to ProgID. Only installed add-ons
  ''' are listed; a name that isn't here takes the functions' failure path.
  ''' </summary>
  Friend Shared mcolIndicators As New Collection

End Class
