''' <summary>
''' Gathers project-wide naming strings as Friend constants, readable anywhere within this assembly.
''' </summary>
Friend Module modMain

    ' Constants
    Friend Const PROJECT_NAME As String = "Patterns Library 3"
    Friend Const PROJECT_NAME_SHORT As String = "Patterns3"
    Friend Const PROJECT_NAMESPACE As String = "OTPatterns32009"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:X\VB60\Dlls\Patterns3.snk"

End Module
