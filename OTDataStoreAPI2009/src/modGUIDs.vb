''' <summary>
''' Holds fixed GUID strings, written without braces, as Friend constants, so only code inside this
''' assembly can read them.
''' </summary>
Friend Module modGUIDs

Friend Const ASSEMBLY_GUID As String = "DD1D9B0E-3477-4DA1-A4E7-D7A6594D4DCB"

Friend Const CResultsMgrClassId As String = "BCFBFEB8-4FE1-4209-9872-37806BBFAAAD"
Friend Const CResultsMgrInterfaceId As String = "A8F93337-9774-4A7B-950C-4C4710C3C43C"
Friend Const CDataStoreLibClassId As String = "943F4F55-BC08-41F9-A610-BCE04403049C"
Friend Const CDataStoreLibInterfaceId As String = "34AF81F8-0854-4381-98F9-563A61D05C2D"
End Module
