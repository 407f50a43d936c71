''' <summary>
''' Declares three constant GUID strings, named as class, interface and assembly identifiers.
''' </summary>
Friend Module modGUIDs

    Friend Const CStrategyFinderLibClassId As String = "F368AE56-D629-434C-BF2F-F80B60B5E23B"
    Friend Const CStrategyFinderLibInterfaceId As String = "706AB1A1-FB95-4B5D-860B-3A52328493BD"
    Friend Const ASSEMBLY_GUID As String = "05BF6139-0388-4C4D-8A45-7B02C24DF580"

End Module

    
