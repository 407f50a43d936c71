''' <summary>
''' Holds process-wide shared state and naming constants. The security object is created when the
''' module first loads, while the pattern manager, tool and pattern list stay Nothing until other
''' code assigns them.
''' </summary>
Public Module modMain

    Friend Const PATTERNS_NAMESPACE As String = "ZennoDex"
    Friend Const PATTERNS3_NAMESPACE As String = "OTPatternsThree2009"

    Public goPatternMgr As CPatternManager
    Public goPatternTool As CPatternTool
    
    Friend goSecurity As New CSecurity
    Friend gcolPatterns As System.Collections.SortedList
    
    ' constants
    Friend Const PROJECT_NAME As String = "Pattern Engine"
    Friend Const PROJECT_NAME_SHORT As String = "PatternEngine"
    Friend Const PROJECT_NAMESPACE As String = "OTPatternEngine2009"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\PatternEngine.snk"
    
End Module
