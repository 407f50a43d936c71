Friend Module modMain

    '-------------------------------------------------
    '-------------------------------------------------
    'App Info - Used In Log Files and Error Handler
    '-------------------------------------------------
    '-------------------------------------------------
    Friend Const PROJECT_NAME As String = "Brokerage User Interface Library" ' Also used for Assembly Title and product
    Friend Const PROJECT_NAME_SHORT As String = "BrokerageUI" 'Used as base in output dir
    Friend Const PROJECT_NAMESPACE As String = "AlviVio"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\BrokerageUI.snk"

End Module
