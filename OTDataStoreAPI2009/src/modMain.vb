''' <summary>
''' Holds project naming constants that only code inside this assembly can see.
''' </summary>
Friend Module modMain

Friend Const PROJECT_NAME As String = "DataStoreAPI"
Friend Const PROJECT_NAME_SHORT As String = "DataStoreAPI"
Friend Const PROJECT_NAMESPACE As String = "OTDataStoreAPI2009"
Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\DataStoreAPI.snk"

''' <summary>
''' Stored in upper case with its .EXE extension.
''' </summary>
Friend Const ENGINE_PROCESS_NAME As String = "OTDataStoreEngine2009.EXE"

End Module
