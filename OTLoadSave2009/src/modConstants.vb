' Names the library in a long, short and namespace form as Friend constants, visible only inside
' this assembly.
Option Strict On
Option Explicit On

Friend Module modConstants

       '--------------------------------------------------------------------------------
       ' Declarations

       Friend Const PROJECT_NAME As String = "Load/Save Library"
       Friend Const PROJECT_NAME_SHORT As String = "LoadSave"
       Friend Const PROJECT_NAMESPACE As String = "OTLoadSave2009"

End Module
