' Holds GUID strings for this assembly and for its library classes, with a ClassId and an
' InterfaceId constant for each class. The values are plain registry-format strings without
' braces. The module only declares them and has no logic of its own.
Option Strict Off
Option Explicit On


Friend Module modGUIDs

  ''' <summary>
  ''' Identifies the whole assembly, separately from the per-class pairs below.
  ''' </summary>
  Friend Const ASSEMBLY_GUID As String = "FE022DBE-465E-471F-A1FA-9BB96CFD4E7F"

  '----Libraries
  Friend Const CNSIndicatorMainClassId As String = "A006C91A-57C6-476B-BBA6-4AAC2A10126B"
  ''' <summary>
  ''' Each ClassId is followed by the InterfaceId of the same class. Keep the pairs together and
  ''' every value unique, since two types sharing one GUID could not be told apart.
  ''' </summary>
  Friend Const CNSIndicatorMainInterfaceId As String = "AE866F68-BBF3-4997-9D57-5F5738781F13"
  Friend Const CIndicatorLibClassId As String = "181E4F95-DAC2-4CF8-82F7-F3B8A44F8682"
  Friend Const CIndicatorLibInterfaceId As String = "BD1C9CE8-4CB5-4159-9878-1E90BCDDAC6C"

  ''' <summary>
  ''' The CCalc_ pairs follow the same ClassId-then-InterfaceId pattern, one pair per calculation
  ''' class.
  ''' </summary>
  Friend Const CCalc_DPCOTDataClassId As String = "52FBE02F-E7E3-45BB-92C8-07797354B9E7"
  Friend Const CCalc_DPCOTDataInterfaceId As String = "DD0638A4-0F4D-4BA4-A03D-89994DFBB4CB"
  Friend Const CCalc_DPMedianClassId As String = "C4A2E495-0E97-4F11-95FD-7D3BE3F26AAD"
  Friend Const CCalc_DPMedianInterfaceId As String = "E19088B3-1749-49E5-8C70-5808E659E358"
  Friend Const CCalc_DPSWLevelsClassId As String = "B7C01415-740C-46D8-B54A-9DE9ED415D82"
  Friend Const CCalc_DPSWLevelsInterfaceId As String = "F6D0405D-8872-4F6B-9C0D-B5C518AE9583"
  Friend Const CCalc_DPTrendLinesClassId As String = "58DD7C7B-246B-4E14-88EC-3F5625EF7464"
  Friend Const CCalc_DPTrendLinesInterfaceId As String = "3A996E31-5F4F-4A97-A97C-50FBD93B6F12"
  Friend Const CCalc_DPVolatilityClassId As String = "B75A93B4-D2F0-42B1-8224-7D8C35F269FB"
  Friend Const CCalc_DPVolatilityInterfaceId As String = "96CAED1D-C76E-4FEC-A8B6-BA3F916C2ED5"

  Friend Const CCalc_DPZigZagsClassId As String = "BD55E152-73F3-44BA-B952-5F2E6D6C6E54"
  Friend Const CCalc_DPZigZagsInterfaceId As String = "7DC97BDE-B378-4B41-ADFB-E8B4B57EFA17"
  ''' <summary>
  ''' These two use lowercase hex digits. GUID parsing ignores case, so they equal the uppercase
  ''' spelling of the same value.
  ''' </summary>
  Friend Const CCalc_SeasonalityModuleClassId As String = "770C81A0-0AAE-457a-88BE-B611E069790D"
  Friend Const CCalc_SeasonalityModuleInterfaceId As String = "B847EC16-1CF3-4cd0-876A-0205281816DE"
  Friend Const CCalc_SimpleMovAvgClassId As String = "896578C2-9689-4415-9F61-56BA1C47519A"
  Friend Const CCalc_SimpleMovAvgInterfaceId As String = "FDBE191E-A4A7-4437-BB83-A36CF461B7A4"

  Friend Const CCalc_PointAndFigureClassId As String = "0372DFC0-AA69-4208-BFD9-3BDB1950DE05"
  Friend Const CCalc_PointAndFigureInterfaceId As String = "63D94324-45FE-4630-A03B-8D4F9B36433D"

  Friend Const CCalc_EquityCurveClassId As String = "5F8E76A5-069D-4E96-9A77-BC095C6FB3F4"
  Friend Const CCalc_EquityCurveInterfaceId As String = "457DECFA-3624-4CCD-8885-90382BD4B92C"


End Module
