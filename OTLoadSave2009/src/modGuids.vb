' Holds a GUID string for the assembly and a class ID and an interface ID for each of eight
' classes. The module is Public but every constant is Friend, so only this assembly can read them.
' No value is used inside this module.
Option Strict On
Option Explicit On

Public Module modGuids

    '--------------------------------------------------------------------------------
    '   Public Enum(s)
    '--------------------------------------------------------------------------------
	'   Guids are used for version compatibility checking.  Change them
	'   only if there is a major interface change that is not backward
	'   compatible!


	' Assembly GUID
	Friend Const ASSEMBLY_GUID As String = "10DEE942-D439-4085-89E0-E2A12BEC180D"

	' CLoadSaveLib
	Friend Const CLoadSaveLibClassId As String = "9F01A095-50A7-4052-822D-463B42846FB5"
	''' <summary>
	''' Each class and interface ID must stay distinct from every other one here, since COM tells
	''' registered types apart only by these values.
	''' </summary>
	Friend Const CLoadSaveLibInterfaceId As String = "CDD5A35A-C616-4BBE-9470-E7822C26C618"

	' CLSAIQ
	Friend Const CLSAIQClassId As String = "0C50B43B-8D67-4D2D-9720-2D886092D6E3"
	Friend Const CLSAIQInterfaceId As String = "0A5560D4-E071-4A56-A837-A44E07ACFE21"

	' CLSMetaStock
	Friend Const CLSMetaStockClassId As String = "39482206-B3AA-4FBA-B591-EE365E79D57A"
	Friend Const CLSMetaStockInterfaceId As String = "5B406717-3D71-43F5-877E-0E67F3748377"

	' CLSNirvana
	Friend Const CLSNirvanaClassId As String = "06B91863-6723-4AE7-82D4-7D67D8A40BFA"
	Friend Const CLSNirvanaInterfaceId As String = "41541C2A-5F61-4C0C-9768-C88CE59ABE34"

	' CLSTC2000
	Friend Const CLSTC2000ClassId As String = "22EC5EC4-2017-4B9A-93D7-F3E54F34DFD7"
	Friend Const CLSTC2000InterfaceId As String = "9686C7D5-D480-4E82-A8A2-E5A34C2F4685"

	' CLSCSV
	Friend Const CLSCSVClassID As String = "7D8B7822-0A3D-48D6-B784-41C976A71693"
	''' <summary>
	''' VB identifiers ignore case, so code may refer to these as ClassId or InterfaceId just like
	''' the other pairs.
	''' </summary>
	Friend Const CLSCSVInterfaceID As String = "333D9AB6-C2BC-47C0-89DE-1A8C813D6907"

	' CTesting
	Friend Const CTestingClassId As String = "65076174-C97D-4218-920C-9F22872EC1EE"
	Friend Const CTestingInterfaceId As String = "52D69C4A-8EE7-4D77-81D3-162CA6FC9F8D"

	' CLSCSI
	Friend Const CLSCSIClassId As String = "E103C66B-D802-4BB0-8EA4-D1337E4CCCFD"
	Friend Const CLSCSIInterfaceId As String = "54018B0C-08D5-4964-80F4-B7D19786E6CE"

End Module
