''' <summary>
''' Holds project-wide naming constants: a display name, a short name, the root namespace, and the
''' path of the strong-name key file.
''' </summary>
Friend Module modMain

    ' ************************************************************************
    ' constants
    ' ************************************************************************

    ' used by modOTError
    Friend Const PROJECT_NAME As String = "Nirvana Broker Library"
    Friend Const PROJECT_NAME_SHORT As String = "NirvanaBroker"
    Friend Const PROJECT_NAMESPACE As String = "OTNirvanaBroker2009"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\NirvanaBroker.snk"

End Module
