''' <summary>
''' Holds the COM class and interface GUIDs used by CVendorsUtils's ComClass attribute, and the
''' assembly GUID, as string constants.
''' </summary>
Module modGuids
    'GUIDS - GENERATED UNIQUE IDs--------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Friend Const CVendorsUtilsClassID As String = "AB30E2E3-7741-4332-A778-38759C61BA46"
    Friend Const CVendorsUtilsInterfaceID As String = "D3477EE1-8741-41e9-B799-51B160EBA45C"

    Friend Const ASSEMBLY_GUID As String = "4DDCC48B-D078-4009-A009-FC732A26BA51"

End Module
