Friend Module modGUIDs
    '
    '---------------------------------------------------------------------------
    'Common Modules
    '---------------------------------------------------------------------------
    Friend Const ASSEMBLY_GUID As String = "8A936CBB-61B5-4F02-A247-1DE63BCEAB7C"

End Module
