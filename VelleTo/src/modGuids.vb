''' <summary>
''' Holds the assembly GUID as a constant shared across the project.
''' </summary>
Friend Module modGuids

Friend Const ASSEMBLY_GUID As String = ""

End Module
