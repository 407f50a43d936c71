''' <summary>
''' Holds the GUID strings for the assembly and for its classes and interfaces as Friend constants,
''' so they are visible only inside this assembly. Each class name appears twice, once ending in
''' ClassId and once in InterfaceId, which gives one pair per class. The module has no methods or
''' state, and every value is a compile-time constant.
''' </summary>
Module modGUIDs

    '################################################################################
    ' GUIDs for the classes and interfaces of this assembly, as well as the assembly
    ' itself.
    '################################################################################

    Friend Const ASSEMBLY_GUID                          As String = "46958826-733C-4D87-A4EE-5FDD9A03605D"
    ''' <summary>
    ''' Pairs run in alphabetical order of class name, with the ClassId line first. A new class
    ''' needs both entries, and each value must differ from every other GUID in this module.
    ''' </summary>
    Friend Const CDrawAlertClassId                      As String = "F26284A7-6EC2-4BD4-915B-1C584AB7D483"
    Friend Const CDrawAlertInterfaceId                  As String = "1B949512-0DE9-4C23-86D3-8CA0B962189E"
    Friend Const CDrawEightsClassId                     As String = "12F9CB1B-BA2D-4095-A09F-98A62EB782F3"
    Friend Const CDrawEightsInterfaceId                 As String = "DE29A607-B448-4BA0-941A-14EB220BA957"
    Friend Const CDrawEquityCurveClassId                As String = "C4AECAC6-6250-44FC-AC29-EE3DCBB658A0"
    Friend Const CDrawEquityCurveInterfaceId            As String = "5D8D96AC-5037-4676-8C99-224D3C0F3AA3"
    Friend Const CDrawFulcrumClassId                    As String = "69295F0A-7590-43A6-AE80-1C17E168A229"
    Friend Const CDrawFulcrumInterfaceId                As String = "387D1B87-1EDF-462B-9B7D-11A59539EF33"
    Friend Const CDrawRewardRiskClassId                 As String = "13C14CDB-2BCC-4BF8-8C1E-FB748C435E29"
    Friend Const CDrawRewardRiskInterfaceId             As String = "8DE5F8C3-993E-4082-8217-22DBDAD987D4"
    Friend Const CDrawSignalClassId                     As String = "FBD52AD3-3955-47A3-8131-96ED2ED7E85F"
    Friend Const CDrawSignalInterfaceId                 As String = "B8A3CFFE-91AD-4814-9C72-94C03DE9687E"
    Friend Const CDrawStrategyFinderCurveClassId        As String = "4A3E889A-B4AB-4D0B-AEFB-60DC99837EBE"
    Friend Const CDrawStrategyFinderCurveInterfaceId    As String = "3BA0B49D-4AD2-4EAD-9413-FCC2D10AAA1A"
    Friend Const CDrawTrendlineClassId                  As String = "52B6AB89-C3CC-454E-BFF6-323364DFDF5C"
    Friend Const CDrawTrendlineInterfaceId              As String = "E1A5930E-DB0D-4D42-B23A-CA8E01735A41"
    ''' <summary>
    ''' Unlike the pairs above, these names lack the CDraw prefix, but the layout is the same:
    ''' ClassId, then InterfaceId.
    ''' </summary>
    Friend Const COTGraphsLibClassId                    As String = "B6CE2169-886F-4653-9318-D68F6E2DD5A7"
    Friend Const COTGraphsLibInterfaceId                As String = "A23B47DE-1889-424B-B487-9781CBFEFD45"
    Friend Const CSystemPlotClassId                     As String = "A8C2B03A-2423-4C15-9A8B-DC4465BEA0E6"
    Friend Const CSystemPlotInterfaceId                 As String = "BC526E20-6D5E-4C0F-BB05-72D2F26C47EF"
    ''' <summary>
    ''' CSystemPlotObj has its own pair, separate from the CSystemPlot pair just above, so the two
    ''' names need distinct GUIDs despite their shared prefix.
    ''' </summary>
    Friend Const CSystemPlotObjClassId                  As String = "0012885F-AB59-4879-85CA-3A141D56E6C4"
    Friend Const CSystemPlotObjInterfaceId              As String = "7AD4E151-5EA9-4CDD-AD0D-E361D939D6C3"

End Module
