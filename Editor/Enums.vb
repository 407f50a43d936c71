Option Strict Off
Option Explicit On

''' <summary>
''' Enumerations shared by the editor's controls.
''' </summary>
Public Module Enums
  ''' <summary>
  ''' Which script language a formula tool serves.
  ''' </summary>
  Public Enum UserType
    OTVBA
    OmniLanguage
  End Enum
End Module
