' Defines project-wide naming constants. PROJECT_NAMESPACE concatenates to "OTStrategyWizard2009"
' and TOOLNAME reuses PROJECT_NAME, so a rename needs only one edit.
Imports ObroVia, OTVotingEngine2009, RalviVio
Imports BradaTia.modAppUtils


Module modMain

    Friend Const PROJECT_NAME As String = "Strategy Wizard"
    Friend Const PROJECT_NAME_SHORT As String = "StrategyWizard"
    Friend Const PROJECT_NAMESPACE As String = "OT" & PROJECT_NAME_SHORT & "2009"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\StrategyFinder.snk"
    Friend Const TOOLNAME As String = PROJECT_NAME

End Module
