''' <summary>
''' Holds assembly-private string constants, each a hyphenated GUID in 8-4-4-4-12 form without
''' braces. Most come as a ClassId and InterfaceId pair sharing a name stem, three stems also carry
''' an EventID, and the rest stand alone under a _GUID suffix. Being Const, the values are fixed at
''' compile time and can be used wherever VB requires a constant expression, such as an attribute
''' argument. Friend keeps them out of reach of other assemblies.
''' </summary>
Friend Module modGUIDs

    ''' <summary>
    ''' Stands alone with no paired interface value, and is the only constant named for the assembly
    ''' rather than for a class or control.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "A341051A-5256-4E78-80A2-6BE64A901458"

    ''' <summary>
    ''' Each pair below follows one naming pattern, stem plus ClassId and stem plus InterfaceId, so
    ''' searching for the stem finds every reference to the pair.
    ''' </summary>
    Friend Const CBusyClassId As String = "FA91BCCC-7645-45BA-8030-E661DDB6517B"
    Friend Const CBusyInterfaceId As String = "71B4C877-84F0-44B1-84CF-EE1C7ECE5CA9"

    Friend Const CClipBoardClassId As String = "9610BFA7-CDC2-4E9E-A15D-C0E1FA5EF452"
    Friend Const CClipBoardInterfaceId As String = "530F6780-2EFD-4631-A3C0-519AA5485325"

    Friend Const CGlobalsClassId As String = "9652F3E4-2AF5-4FE8-A4A9-0E46C81D473C"
    Friend Const CGlobalsInterfaceId As String = "CD7629FB-BA35-41AC-9AFA-5A61F5DAA35D"

    Friend Const CSignalsClassId As String = "B94D2B63-0520-49FE-87FA-C551B835A44F"
    Friend Const CSignalsInterfaceId As String = "C41D4936-AE4E-4E00-9440-05DE8C4116F5"

    Friend Const CSecurityDescriptorClassId As String = "50B5AE90-15C3-4C3B-9908-EDBECB20A028"
    Friend Const CSecurityDescriptorInterfaceId As String = "98AD5C12-718A-4F7C-B0DB-BFCEA1298C80"

    Friend Const CSQLClassId As String = "58C89452-F966-4971-91AC-D3F12FF64A7F"
    Friend Const CSQLInterfaceId As String = "E3F92D21-4DA8-4A96-A910-342EA2E8E4E9"

    Friend Const CUtilityClassId As String = "F1563836-0CD9-42D1-8AD8-36E43274C55C"
    Friend Const CUtilityInterfaceId As String = "B72B974A-58B1-447F-AF04-E339B00A342D"

    Friend Const CMenuItemClassId As String = "5930277B-DE6E-4F2D-875B-D31AA50E6B2F"
    Friend Const CMenuItemInterfaceId As String = "9949ED5C-EA1F-45A0-BB96-904F23272E12"
    ''' <summary>
    ''' A third value joins this pair under an EventID suffix. The same three-part layout recurs for
    ''' CContextMenu and ctlCmbPC.
    ''' </summary>
    Friend Const CMenuItemEventID As String = "E8BCEBE7-F968-48F1-9E08-DDB5FC484EDD"

    Friend Const CContextMenuClassId As String = "175DC240-A1D0-4700-9C1A-4356914D4625"
    Friend Const CContextMenuInterfaceId As String = "D3A75619-D2E8-46E6-A478-BC65B3B8A90C"
    Friend Const CContextMenuEventID As String = "8E30E4BF-26E9-460E-AFDF-2AE9ED29F9F4"

    Friend Const CPeriodClassId As String = "35737153-6437-41FE-9E38-2CD82A9B2F0D"
    Friend Const CPeriodInterfaceId As String = "76E53F78-7B5E-46C1-B9DF-46B1B74A31BA"

    Friend Const CPluginsClassId As String = "541EA0CE-25A3-42D5-8216-DCD7C99BB5FE"
    Friend Const CPluginsInterfaceId As String = "DAEBB184-97BD-4699-8CF4-BCE9B5F32F8D"

    Friend Const CIniClassId As String = "3B649A38-C574-4764-9C83-1F5AD993F81D"
    Friend Const CIniInterfaceId As String = "60C8B746-113F-4BCC-9160-43B3640E84E4"

    Friend Const CPlotTemplateCollectionClassId As String = "D41830AD-017D-499B-999A-F2B99B95BA45"
    Friend Const CPlotTemplateCollectionInterfaceId As String = "B6C8BC4F-5948-4EBD-9C5B-419C9BA77113"

    Friend Const CProfitDataClassId As String = "C370AC91-ADED-424E-A46C-C8A783B53C8A"
    Friend Const CProfitDataInterfaceId As String = "58D09FCF-D4CB-4501-99E6-8264A8807C95"

    Friend Const ctlCmbPCClassId As String = "E6762D4B-27CA-410A-AD79-7F82A41A7A2E"
    Friend Const ctlCmbPCInterfaceId As String = "D953639A-C644-4D7D-9B82-9AFD06A30C86"
    Friend Const ctlCmbPCEventID As String = "EA7A2322-1462-4F22-9982-E26A18F331B9"

    ''' <summary>
    ''' From here on, most entries are single values with a _GUID suffix. The CMsgBox and CProfile
    ''' pairs sit among them.
    ''' </summary>
    Friend Const TypeProfit_GUID As String = "BD56695C-CACE-47DD-AE11-528B6EF50454"
    Friend Const TypeProfitStats_GUID As String = "BF8FBBFD-C924-4A91-880C-13B616B8AA64"
    Friend Const enuSigSign_GUID As String = "B99055BB-E6B0-46F3-86D6-26F0603DAFEE"
    Friend Const enuMultiSelect_GUID As String = "1C146F91-1B7F-4B85-83D5-C938C30027CE"
    Friend Const enuCPeriodDescription_GUID As String = "45DD869F-8798-470A-B759-6BB817B3B2AD"
    Friend Const enuOSVersion_GUID As String = "1A4A514B-7DE2-4681-A6D6-D6506A641C1D"
    Friend Const ListItem_GUID As String = "91D46F3E-943B-4141-B21D-FF368DBFF28A"
    Friend Const CMsgBoxClassId As String = "B98233A9-4766-4081-BFD5-9361B28FBFBE"
    Friend Const CMsgBoxInterfaceId As String = "F91B0857-1A45-470E-8B43-F3138A5C6893"

    Friend Const ctlDropDownButton_GUID As String = "5CF5F152-EB2B-4002-B59F-E026035312D1"

    Friend Const ctlHistogramPlot_GUID As String = "D570683D-E570-43DB-A0D8-DBD376FCF187"
    Friend Const ctlCurvePlot_GUID As String = "4E9EB8D0-B218-4DD1-9040-D06EE0290A7F"
    Friend Const ctlPlottableSettings_GUID As String = "A81B20C4-777B-4D85-9D75-9A26A991D85D"
    Friend Const ctlThreadSynch_GUID As String = "FADF5937-B011-43FB-8CAB-9A2B640BC880"

    Friend Const ctlListBoxOwnerDrawn_GUID As String = "E5BEBFF5-2272-4A36-A4FF-D07528D98DEE"
    Friend Const enuOwnerDrawn_GUID As String = "A392B5D3-B54F-4428-B82B-4FF2EBA2AB68"

    ''' <summary>
    ''' This pair spells its suffixes ClassID and InterfaceID. VB identifiers ignore case, so
    ''' references written either way resolve to the same constants.
    ''' </summary>
    Friend Const CProfileClassID As String = "1C0C1FEF-59D8-43E7-B4C2-E14B1AB2E94C"
    Friend Const CProfileInterfaceID As String = "BA398082-3C9F-4D23-9DC8-92F3CEC7F681"

    Friend Const IStrategyManager_GUID As String = "F1264433-3439-47E7-AE54-8B589046EFA8"
    Friend Const ITradePeriodMgr_GUID As String = "80DE479C-DD77-4048-9FD8-0C264F681A44"
    Friend Const ITradePeriodNotify_GUID As String = "AC30BF4B-FFC3-4BA1-86E8-E3ECCB972F97"


End Module
