''' <summary>
''' Gathers project-wide constants: display name, short identifier, root namespace, and the path of
''' the strong-name key file used for the assembly.
''' </summary>
Friend Module modMain

    Friend Const PROJECT_NAME As String = "Genetic Algorithm Solver"
    Friend Const PROJECT_NAME_SHORT As String = "GeneticAlgorithmSolver"
    Friend Const PROJECT_NAMESPACE As String = "VelleTo"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\GeneticAlgorithmSolver.snk"

End Module
