' Holds the fixed identity strings for the assembly's COM-visible classes: a strong-name key file
' path, the assembly GUID, and a class GUID and an interface GUID for each class. Classes such as
' CSymbolMgr pass their pair to the ComClass attribute. Changing any GUID gives that class a new
' COM identity, so clients registered against the old one no longer bind to it.
Option Strict Off
Option Explicit On

Module modGUIDs
    ''' <summary>
    ''' This is the path of the key file used to strong-name the assembly.
    ''' </summary>
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\OTProcess.snk"
    ''' <summary>
    ''' This is the assembly-level GUID. Each class below has its own pair, so every ID must stay
    ''' distinct from the others and from this one.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "4E4EA717-7246-473B-9DEB-9C5C31EC4EE3"
    Friend Const CAnalyzeClassID As String = "F7ED7FB8-FB10-4D26-A4D1-8FB835EFBB4D"
    Friend Const CAnalyzeInterfaceID As String = "774D9A30-4A91-4F41-9FBD-DC745ED178FF"
    Friend Const CAnalyzeServerClassID As String = "6CC9B3F1-CBF3-4927-9DFE-F0858D70F198"
    Friend Const CAnalyzeServerInterfaceID As String = "C1107E3D-4DBD-46D5-B375-9994B92D1812"
    Friend Const CDataServerClassID As String = "8E480EFC-C2D9-467C-B9D2-DFFDFE12C26E"
    Friend Const CDataServerInterfaceID As String = "B83C395F-F94C-476A-B133-89C65501743A"
    Friend Const CDPMgrClassID As String = "CCC9E2D9-016E-4028-BFC2-858933FD7051"
    Friend Const CDPMgrInterfaceID As String = "E9AF777E-172C-4D42-8298-27818B5D5924"
    Friend Const CGlobalsClassId As String = "2BDE38AA-1FBC-4968-A54F-9527BC9BD690"
    Friend Const CGlobalsInterfaceId As String = "EF2D2B95-33F7-4E2E-B09A-8B6DDB7E9339"
    Friend Const CProcessGlobalsClassID As String = "B72F1133-7C48-4E31-8387-362DE4A64CDD"
    Friend Const CProcessGlobalsInterfaceID As String = "8177AD8A-A2E6-48C1-B8DD-94AD1D9779C2"
    Friend Const CProcessLibClassID As String = "37295D95-57A2-4CA2-9716-289706BC6FF7"
    Friend Const CProcessLibInterfaceID As String = "57BE64A0-FE34-45F5-BB0F-45CE4E2684A3"
    Friend Const CProfileClassID As String = "D07CE933-1602-424C-9060-59BE8C83B447"
    Friend Const CProfileInterfaceID As String = "A6383396-D0E3-4515-A87B-684673FBC50D"
    Friend Const CRTDataClassID As String = "381B72BD-28E5-4EF3-BCF1-57563AE95FBD"
    Friend Const CRTDataInterfaceID As String = "5868592A-D55C-4E23-AAF7-C2793495B44B"
    Friend Const CSymbolClassID As String = "99A51EE0-BACF-4B2B-BB6C-39557C24F1E2"
    Friend Const CSymbolInterfaceID As String = "00BB0B5A-54EB-4C7F-81E5-67884B961300"
    ''' <summary>
    ''' CSymbolMgr passes this pair to ComClass, with the class ID first and the interface ID
    ''' second.
    ''' </summary>
    Friend Const CSymbolMgrClassID As String = "736076E6-12A6-4DE2-A9C0-310D0D357E5B"
    Friend Const CSymbolMgrInterfaceID As String = "23F4EB28-0A47-435D-83EA-6B1549883605"
    ''' <summary>
    ''' Each ClassID and InterfaceID pair is named in its class's ComClass attribute, so renaming a
    ''' constant means updating that attribute too.
    ''' </summary>
    Friend Const CCOTDataClassID As String = "4211691C-9EB7-493D-B9BA-1FF55F5E88F2"
    Friend Const CCOTDataInterfaceID As String = "2FA1CD57-3CDA-48C9-B829-61C863F4DA37"
    Friend Const CCOTCommodityDataClassId As String = "B88C6C75-C3FC-47F2-BCA7-B9E9E4FB5B29"
    Friend Const CCOTCommodityDataInterfaceId As String = "58929D12-94AC-465B-B41A-E5906E865567"
    Friend Const CGraphicalObjectsClassId As String = "828AFBC6-BB31-445F-8EA1-D5CBAB214CB4"
    Friend Const CGraphicalObjectsInterfaceId As String = "323F1FEC-7E58-4F9F-B4FD-BF497D7A3631"
    Friend Const CPersistenceGOClassId As String = "5C503659-C3A9-49E8-BF90-4FB889500D0A"
    Friend Const CPersistenceGOInterfaceId As String = "4C4C48FE-4F62-44C8-8FC7-8618269C76AD"
    Friend Const CSecurityClassId As String = "FDA88989-CC38-4B61-8C83-4537C1C75590"
    Friend Const CSecurityInterfaceId As String = "DCFAC209-8977-4593-B0A8-F1E0FE7463DF"
    ''' <summary>
    ''' This is the only event-interface ID in the list. ComClass takes it as a third GUID for a
    ''' class that raises events.
    ''' </summary>
    Friend Const CSecurityEventID As String = "20645569-B074-4150-80EE-7E69B4B660E8"
    Friend Const CSeasonalityClassID As String = "BFBB6DB4-265F-4CF9-ACE3-A142E82F7F01"
    Friend Const CSeasonalityInterfaceID As String = "8B7D0271-A518-40A6-8D54-1F0FD23C33F0"
    Friend Const CSeasonalityDataClassID As String = "5741F2E7-E634-4C4F-BEEC-D33DF978A161"
    Friend Const CSeasonalityDataInterfaceID As String = "3112A1F9-305C-468A-AD8B-9E3ABBE9D46D"
       
End Module
