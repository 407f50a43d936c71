Module modMain


    '################################################################################
    ' Various constants used across various methods. As the code is a port from the
    ' Delphi version of this library, it is advised not to fiddle around with these
    ' values unless you know what you do (since the Delhpi version may be affected
    ' by this change which may result in different versions of this library behaving
    ' differently depending on which language you use).
    '################################################################################

    '########################
    ' Project-wide constants
    '########################
    
    Friend Const PROJECT_NAME                               As String = "Graphical Objects Library"
    Friend Const PROJECT_NAME_SHORT                         As String = "Graphs"
    ''' <summary>
    ''' Must stay equal to the Namespace declared in these files.
    ''' </summary>
    Friend Const PROJECT_NAMESPACE                          As String = "OTGraphs2009"
    ''' <summary>
    ''' This absolute path resolves only on machines that have the same drive and folder layout.
    ''' </summary>
    Friend Const PROJECT_ASSEMBLY_KEY                       As String = "W:\VB60\Dlls\Graphs.snk"

End Module
