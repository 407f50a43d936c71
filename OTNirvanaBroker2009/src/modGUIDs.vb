Option Strict Off
Option Explicit On

''' <summary>
''' Identifiers are kept as strings in 8-4-4-4-12 hex form without braces. Friend keeps them
''' visible only inside this assembly.
''' </summary>
Friend Module modGUIDs

    ' ************************************************************************
    ' Main .NET Assembly GUID
    ' (NOTE: use Tools.Guid to create a new random GUID!)
    ' ************************************************************************
    Friend Const ASSEMBLY_GUID As String = "8E37A7DC-F38D-466A-B7D1-F2CBAA142396"

    ' ************************************************************************
    ' Testing Interface
    ' ************************************************************************

    Friend Const CTestingClassId As String = "E6C7A896-ADD9-483E-8C23-CD5C2CCC13DD"
    Friend Const CTestingInterfaceId As String = "23FB479B-8F09-4E05-9511-5EA2505279FA"

End Module
