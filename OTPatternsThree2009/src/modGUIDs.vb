''' <summary>
''' Holds fixed GUID strings as Friend constants, so they are visible only inside this assembly.
''' There is one assembly-level value, then one pair for the library and for each pattern type,
''' named as a class identifier and an interface identifier. Nothing here computes or checks the
''' values; callers read them as plain text.
''' </summary>
Friend Module modGUIDs

    ''' <summary>
    ''' Written without surrounding braces, so any code that needs a braced or parsed Guid must
    ''' convert the string itself.
    ''' </summary>
    Friend Const ASSEMBLY_GUID As String = "81BCDE46-6904-4474-8AFF-84AD337548A4"

    ''' <summary>
    ''' Each class identifier sits directly above its matching interface identifier, and every value
    ''' here is distinct.
    ''' </summary>
    Friend Const CPatternsLibClassId As String = "AD668FA4-110B-496A-A18F-9DDFBAD1F430"
    Friend Const CPatternsLibInterfaceId As String = "54F7029E-9BFC-409E-BA92-D752A1710A1F"

    Friend Const CPatternFibonacci3ClassId As String = "2A9F74F0-9F43-47ED-A844-BFD0AC693897"
    Friend Const CPatternFibonacci3InterfaceId As String = "953AE7F9-D26C-4B06-8426-A8C5ACACD183"

    Friend Const CPatternGap3ClassId As String = "19DD2996-E844-4FBD-A959-6C38D95FD700"
    Friend Const CPatternGap3InterfaceId As String = "33A5CFFD-46CC-45C3-BEC7-E8AD6991FC6B"

    Friend Const CPatternSaucer3ClassId As String = "4F5985D1-8A29-4589-8ACC-1BFF3D8274BE"
    Friend Const CPatternSaucer3InterfaceId As String = "371C753A-796C-4FB1-832D-118427856D2F"

    Friend Const CPatternVolume3ClassId As String = "AB70F8BD-5700-4369-A412-F081F29B9358"
    Friend Const CPatternVolume3InterfaceId As String = "BE81EDB9-AAD5-497F-AE35-59A38FC3FA30"

    Friend Const CPatternTrendlines3ClassId As String = "8DED5490-4580-4FC3-8033-DD16D78D651E"
    Friend Const CPatternTrendlines3InterfaceId As String = "E0B3198C-2819-4E87-8D7E-B267C89405E8"
    Friend Const CPatternConsolidations3ClassId As String = "8FFF4EA1-B000-496C-84C0-220070598877"
    Friend Const CPatternConsolidations3InterfaceId As String = "46710AD0-CF61-4859-890C-B3AA96013811"
    Friend Const CPatternSupportResistance3ClassId As String = "E5611BB6-98A5-40B9-906F-6E8E6F7326E1"

    ''' <summary>
    ''' Belongs with the support-resistance class identifier above despite the blank line between
    ''' them.
    ''' </summary>
    Friend Const CPatternSupportResistance3InterfaceId As String = "F5FF919A-8F9E-45A1-A331-D0BC3B6B4E58"
End Module
