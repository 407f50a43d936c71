Module modGUIDs
'4/22/03
'This module allows us to place all the Globals in one
'central place so that UUIDGEN uses the most recent
'and when globals are used they always match!
'This also allows us to keep the global ids out of the
'files/forms/classes

Friend Const ASSEMBLY_GUID As String = "00A54A9D-619C-48AA-8A35-89DBB9861950"

Friend Const INSINIGUID As String = "8DB4E3B4-59B4-4707-972D-D61C42E7343B"
Friend Const INSDisplaySettingsGUID As String = "1F31019F-1091-469C-B27D-722B22DB7D1C"

Friend Const CIniClassId As String = "43B8DFA2-4713-4FF3-941A-D2B7B72C1911"
Friend Const CIniInterfaceId As String = "58135930-567C-4216-91EF-32EDC9FD5EB2"

Friend Const CBusyClassId As String = "ED049C7F-D979-4FF4-B40A-B2BF872FB5F6"
Friend Const CBusyInterfaceId As String = "F30D519C-A97C-4E26-AEBE-126FCE41FAA6"

Friend Const enuMousePointers_GUID As String = "78DD3699-D734-42F3-905F-15BBFBDF7816"

Friend Const INSMouseCBGUID As String = "3D8FF99F-7D2C-437E-840D-0D52888AD4C1"
Friend Const INSMouseGUID As String = "70AB005B-188E-4E26-91A6-5C4182EC9B29"
Friend Const INSMouseFormGUID As String = "69ED8987-B01A-4EAE-88E7-3EBBE8F75DE1"

    Friend Const IOTProcessStatusGUID As String = "3D7785BA-51AF-4955-B35A-B5DA4CC8727A"

Friend Const enuOSVersion_GUID As String = "89D4BC4D-C42B-49EF-A8EF-5B569C19865C"
Friend Const ListItem_GUID As String = "215EA734-42B1-46DF-8CA2-6FFC2032617C"
Friend Const enuLineStyle_GUID As String = "4F15D733-7EEA-4EAE-AEFD-1F883EB37C05"

End Module
