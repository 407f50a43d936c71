' Declares project naming constants, a strong-name key file path and a one-element list of
' language DLL paths relative to some root folder.
Option Strict On
Option Explicit On 

Imports ObroVia
Imports BradaTia
Imports OTCore2009

Module modMain

#Region "Project Specific Constants"

    Friend Const PROJECT_NAME As String = "Trade Plan Engine Library"
    Friend Const PROJECT_NAME_SHORT As String = "TradePlanEngine"
    Friend Const PROJECT_NAMESPACE As String = "OTTradePlanEngine2009"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\TradePlanEngine.snk"

#End Region

#Region "Language DLL versioning"

    ''' <summary>
    ''' ReadOnly fixes only the array reference, so code can still overwrite its elements.
    ''' </summary>
    Friend ReadOnly msLanguageDll() As String = {"\Dlls\OTLanguage2009.dll"}

#End Region

End Module
