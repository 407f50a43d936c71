Module modMain

    Friend Const PROJECT_NAME As String = "Patterns Library"
    Friend Const PROJECT_NAME_SHORT As String = "Patterns"
    ''' <summary>
    ''' Must equal the Namespace ZennoDex declared around these modules, so rename both together.
    ''' </summary>
    Friend Const PROJECT_NAMESPACE As String = "ZennoDex"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\Patterns.snk"
    
End Module
