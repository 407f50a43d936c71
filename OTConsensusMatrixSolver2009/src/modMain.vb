' Declares project naming constants shared across the assembly, where Friend scope hides them from
' other assemblies.
Option Strict Off
Option Explicit On

Module modMain
	
	Friend Const PROJECT_NAME As String = "Consensus Matrix Solver"
	Friend Const PROJECT_NAME_SHORT As String = "ConsensusMatrixSolver"
	Friend Const PROJECT_NAMESPACE As String = "OTConsensusMatrixSolver2009"
	Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\ConsensusMatrixSolver.snk"
End Module
