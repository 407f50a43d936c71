''' <summary>
''' Holds constant GUID strings: one for the assembly, plus a class ID and an interface ID for each
''' of three classes. Changing any value gives that class or interface a different identity.
''' </summary>
Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "45F62A20-6FB6-414E-BA88-CAAE8FC8FE02"

    Friend Const CFOLIOfnLibClassId As String = "96B4685D-1392-418F-8784-23F3245F19D1"
    Friend Const CFOLIOfnLibInterfaceId As String = "700FBE3A-3674-4E80-8B5E-FFB3E7385672"

    Friend Const CTestingClassId As String = "F97B3E3D-8A24-4326-B8B4-1D2A1C286D80"
    Friend Const CTestingInterfaceId As String = "B9805331-DB20-4AE3-9F0F-EAC7F78DC54A"

    Friend Const CIniClassId As String = "AEBDC3D8-D526-488B-ADB4-495308920980"
    Friend Const CIniInterfaceId As String = "F131A775-9A75-480B-BD83-5A1641652FA8"
End Module
