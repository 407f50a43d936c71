' Holds project-wide name constants and the shared engine globals.
Option Strict On
Option Explicit On
Imports System
Friend Module modMain

    Friend Const PROJECT_NAME As String = "Reporting Engine"
    Friend Const PROJECT_NAME_SHORT As String = "ReportingEngine"
    Friend Const PROJECT_NAMESPACE As String = "RalviVio"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\ReportingEngine.snk"

    Friend Const ALLSTRATEGIES As String = "All Strategies"

    '   ************************* OBROVIA REQUIRED *********************************
    Friend goReportingEngineLib As CReportingEngineLib
    ''' <summary>
    ''' Created with New, so it exists as soon as the module is first used.
    ''' </summary>
    Friend goSecurity As New CSecurity
    '************************* OBROVIA REQUIRED *********************************

End Module
