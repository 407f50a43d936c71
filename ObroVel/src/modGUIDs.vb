#Region "Header"
'-----------------------------------------------------------------------
' File:         modGUIDs.bas
' Description:  Class Ids and interface Ids for the library's objects
'-----------------------------------------------------------------------
#End Region

''' <summary>
''' Holds String constants in GUID form that are visible only inside this assembly: one for the
''' assembly, then Ids grouped by a shared name prefix. Each group has a ClassId and an InterfaceId,
''' and most also have an event Id. CNSDataLib, CLSNSData and CIni have no event Id, and the one for
''' CEODNSData is spelled EventsId. The module has no methods or state and only supplies fixed
''' values. Because each value is a Const, it is a compile-time constant and can be used where a
''' constant expression is required, such as an attribute argument.
''' </summary>
Public Module modGUIDs
    ' The following GUID is the Assembly Id.
    Friend Const ASSEMBLY_GUID As String = "323100E0-5028-4320-9B6F-07F570BBFBF7"
    Friend Const CNSDataLibClassId As String = "122F801C-AC0D-4668-8821-2F13C3828422"
    Friend Const CNSDataLibInterfaceId As String = "1E327D84-B70B-4FE9-8C8F-17E710BCC417"
    Friend Const CLSNSDataClassId As String = "BCB11050-D994-4A2F-8B7A-5BD51279F6A3"
    Friend Const CLSNSDataInterfaceId As String = "E2937A33-B4F8-4865-88B3-B04C6E1FBD50"
    Friend Const CBatchDownloadClassID As String = "FE3B0FD5-2645-46B4-ABB3-21DD50FCF01A"
    Friend Const CBatchDownloadInterfaceID As String = "A7C30AD4-16A2-41FD-933E-077D9D21E52B"
    Friend Const CBatchDownloadEventID As String = "A499511B-B3BA-4B79-B479-E6254C543F6C"
    Friend Const CIniClassId As String = "3FC6B56B-700B-4453-B71A-D3A8878DC4D4"
    Friend Const CIniInterfaceId As String = "32164FA1-C590-409D-ACA2-1BA0614A2E98"
    Friend Const CEODNSDataClassId As String = "62FD84AF-7B8F-4A8E-9DBC-16537641DADE"
    Friend Const CEODNSDataInterfaceId As String = "6EC4146E-F502-457D-BCC0-2E74332DF357"
    Friend Const CEODNSDataEventsId As String = "59A8E7B9-9679-474F-A8EE-352E16E25C77"
    Friend Const ctlOmniScansClassId As String = "5D9620C6-3C15-4A22-AB4A-9A6004FEB86D"
    Friend Const ctlOmniScansInterfaceId As String = "D0B193AE-60CB-4E1C-A79A-3E284BB48A7E"
    Friend Const ctlOmniScansEventID As String = "E717266D-DA79-475E-9673-5A2B0AF70067"
    Friend Const COmniScansClassId As String = "A8612F13-4B62-493C-9F07-27691E9DE8E1"
    Friend Const COmniScansInterfaceId As String = "657C4841-6159-4047-A977-3A8FB790F2C0"
    Friend Const COmniScansEventID As String = "9F6CF0B1-7E71-4B72-AA55-2B422F010C0B"
    Friend Const COS_SymbolListMgrClassId As String = "515C2FF7-0BD2-4377-850B-71E21DF0921C"
    Friend Const COS_SymbolListMgrInterfaceId As String = "7F52CF88-83BD-4CC6-94BD-DA29E908BA12"
    Friend Const COS_SymbolListMgrEventID As String = "4452635B-C27D-4CBA-92B7-B71D25B84C94"
    Friend Const COS_SymbolListClassId As String = "E0C155EB-09E9-4EB7-BEEE-CCFF545E85D2"
    Friend Const COS_SymbolListInterfaceId As String = "F32C6494-5C33-4E51-8BA9-23D5D2343147"
    Friend Const COS_SymbolListEventID As String = "DAB3E79D-24D7-48C5-A258-F8A5DA5186DD"
    Friend Const COS_SymbolListFolderClassId As String = "F1FDB770-E5CE-4DAA-A688-B3A5A195296E"
    Friend Const COS_SymbolListFolderInterfaceId As String = "6A83373D-3F07-4341-B07A-ECB07B19AB42"
    Friend Const COS_SymbolListFolderEventID As String = "678717B2-C857-4CCE-89E6-BBA46CCD2198"
    Friend Const COS_SymbolListFolderCollClassId As String = "04E04831-8D24-42E5-8F14-13175E348C38"
    Friend Const COS_SymbolListFolderCollInterfaceId As String = "299520A4-84E6-4897-ABD9-7EC4520C4991"
    Friend Const COS_SymbolListFolderCollEventID As String = "6F2CDA2F-4657-4FF9-9D49-C1D16498C354"
    Friend Const COS_SymbolListCollClassId As String = "3E717BCD-B135-4C0D-99A7-F186847C8865"
    Friend Const COS_SymbolListCollInterfaceId As String = "D3DB5C6C-2DEA-4221-B9A5-6F11E0E3BB46"
    Friend Const COS_SymbolListCollEventID As String = "4DF3A088-9CEE-4726-BE63-C3A096B058AF"
    Friend Const COS_CriteriaRuleClassId As String = "23A069FA-AED2-4F65-BBE1-AECED8BF9C38"
    Friend Const COS_CriteriaRuleInterfaceId As String = "9E192F4D-D80B-4E65-BCEB-D2E96DB247A2"
    Friend Const COS_CriteriaRuleEventID As String = "30746D84-E5DC-4302-BC5C-B80153E24219"
    Friend Const COS_CriteriaRuleCollClassId As String = "5CE32905-2758-4305-B904-D43A434FD409"
    Friend Const COS_CriteriaRuleCollInterfaceId As String = "612D0879-D95C-4D51-BD3C-62BB6B241F13"
    Friend Const COS_CriteriaRuleCollEventID As String = "E2876300-CD9B-4A9B-B1DA-CED5FE694926"
    Friend Const CCustomGroupClassId As String = "F370183C-3177-4BCC-AF1E-205E2771A298"
    Friend Const CCustomGroupInterfaceId As String = "F0B1D86D-40A4-42AB-AA3A-5EB7F3CD1276"
    Friend Const CCustomGroupEventID As String = "1B12B8B6-B78C-4340-937B-ED1DB964D223"
    Friend Const CCustomGroupCollectionClassId As String = "4D44664A-D2E3-462D-8DCF-80DEF35D6BC6"
    Friend Const CCustomGroupCollectionInterfaceId As String = "E6DBEF64-15C7-4CBB-83F2-71F5B032EDC0"
    Friend Const CCustomGroupCollectionEventID As String = "12CCD95B-06F8-4AA0-9BED-A49630B4A328"
    Friend Const CCustomGroupManagerClassId As String = "C4783DF8-DBB9-4E35-8E6B-36D06BC2EAE0"
    Friend Const CCustomGroupManagerInterfaceId As String = "3CE8C83B-FF63-4D13-BE67-CA92F97FAA52"
    Friend Const CCustomGroupManagerEventID As String = "47536126-9F7C-417A-816B-C907E235E27F"
    Friend Const CNSSymbolClassId As String = "66AC35DF-F221-4610-8277-ACB13458EFCA"
    Friend Const CNSSymbolInterfaceId As String = "968885E0-17FC-44DD-AE3A-2B2264438540"
    Friend Const CNSSymbolEventID As String = "47B8297E-AA66-481B-A68A-41FB3DBE5505"
    Friend Const CSecurityClassId As String = "3596308A-194C-4A9C-AC54-01C53A155705"
    Friend Const CSecurityInterfaceId As String = "9A3DDB64-76E3-4831-8773-CE4382D8EF2E"
    Friend Const CSecurityEventID As String = "1B831CDB-8B08-4E7E-9A8E-2A273B98382C"
    Friend Const CSubscriptionClassId As String = "1610516D-8A9D-4BE9-83E6-FF3A5AB5EB55"
    Friend Const CSubscriptionInterfaceId As String = "7BE3E514-BE22-45DC-B393-54708DE90A14"
    Friend Const CSubscriptionEventID As String = "A2571563-F34C-4C60-B6D6-FB66D992F95A"
    Friend Const CSubscriptionCollectionClassId As String = "B9D94709-A052-4A23-B45E-F2BC2AD53362"
    Friend Const CSubscriptionCollectionInterfaceId As String = "FC1059EF-1A7B-4A12-89CA-EC6207A9A37D"
    Friend Const CSubscriptionCollectionEventID As String = "B4DD6FCA-9914-4F59-A1C8-4F75F831C2EC"

End Module
