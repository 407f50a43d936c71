''' <summary>
''' Holds a table of Friend string constants, each a GUID written as 32 hexadecimal digits in
''' 8-4-4-4-12 groups without braces, which other code in the same assembly reads by name. The
''' module has no methods, no mutable state and no call order; every member is a compile-time
''' constant, so its literal is copied into each place that uses it and nothing runs at startup.
''' Because the members are Const, they can appear where Visual Basic demands a constant expression,
''' such as an attribute argument. The comment headers split the table into groups, but a constant's
''' group has no effect on its value or type.
''' </summary>
Module modGUIDs

    ''' <summary>
    ''' Has no As clause, so its type comes from the string literal and it is still a String, as are
    ''' the three other constants written without one (the two below and the last in the module).
    ''' Because a Const is copied into each place that uses it, editing this value changes every
    ''' reference in the assembly at the next build, while any copy already stored or registered
    ''' outside the program keeps the old value.
    ''' </summary>
    Friend Const ASSEMBLY_GUID = "84CADCF2-1FE3-477A-8A93-465BEAFAA7ED"
    'base lib
    Friend Const CBaseLibClassId = "5186E16B-2AEA-463F-A3D4-6507A8BB9D8D"
    ''' <summary>
    ''' Forms a pair with the class constant on the line above. The two values differ, so exchanging
    ''' the names at a point of use compiles cleanly and only shows up at run time as the wrong
    ''' identifier.
    ''' </summary>
    Friend Const CBaseLibInterfaceId = "C0B5DBA6-D09E-4499-8946-E24340F4A90D"
    ''' <summary>
    ''' Names in this run end in GUID with no separator. Most constants further down end in _GUID,
    ''' and a few end in ClassId, InterfaceId or ClassID, so a search by one suffix alone misses
    ''' part of the table.
    ''' </summary>
    Friend Const INSVotingSignalsGUID As String = "99BBF335-DF75-4EE6-951C-F034AD9F14DB"
    Friend Const INSVoteLineGUID As String = "1AD75FE4-53E7-40C1-8E5D-FB4681104F3E"
    Friend Const INSIndicatorGUID As String = "AC93C5F3-E4C2-4048-A650-FD936A5A63B3"
    Friend Const INSStopInfoGUID As String = "86AC2F7A-9124-410A-B65C-279CDBDE420D"
    Friend Const INSStrategyBlockGUID As String = "3B04834A-7E7A-49B6-95F5-5F10E2B03BDB"
    Friend Const INSMeasureGUID As String = "6F012ACA-6FBF-4C93-B375-B7C9C7F0F3B4"
    Friend Const IOTSystemGUID As String = "7197EF84-E2D6-42E0-B2E9-3BBA2E070BFE"
    Friend Const INSStopsGUID As String = "F794E554-93B7-4669-97AD-1F4943DF773D"
    Friend Const INSSDKTestingGUID As String = "0626F151-2D76-47DE-B0A9-7A8E546AC3F5"
    ''' <summary>
    ''' Each value is a 36-character string that New Guid(String) and Guid.Parse accept as it
    ''' stands. A typo that breaks the 8-4-4-4-12 grouping or adds a non-hex character still
    ''' compiles, and it only fails when the string is parsed.
    ''' </summary>
    Friend Const INSAnalyzeNotifyGUID As String = "FC12F06A-CC24-4E23-B3FB-0CAAB0D46801"
    Friend Const INSDataNotifyGUID As String = "18BF5C48-A7DE-4313-99D7-318999E6EB92"
    Friend Const INSCalculationsGUID As String = "7DD6FAB2-7DE3-467A-9D2F-AE2ADF1AFDB1"
    Friend Const INSMouseGUID As String = "2184EB9D-7E35-4233-8BB8-92B111B45A70"
    Friend Const INSMouseCBGUID As String = "DE1EE660-EC8E-4DEA-8F07-C5629F881A36"
    Friend Const INSMouseFormGUID As String = "5BEF16C5-ED16-495B-B67C-57C07C95D359"
    Friend Const INSLoadSaveGUID As String = "3BB16F6B-45C7-4962-924E-88DC11DD23B8"
    Friend Const IOTTestingGUID As String = "708FD843-D65D-4639-B8D7-35AA60E5D0EF"
    ''' <summary>
    ''' A second Const with a name already in the module is a compile error. A second Const that
    ''' reuses an existing value compiles, however, and gives two names the same identifier, so a
    ''' new entry needs a freshly generated GUID rather than an edited copy of a neighbour.
    ''' </summary>
    Friend Const IOTVBAScriptNotifyGUID As String = "9ADF713C-893C-48D6-8928-A245986E0882"
    Friend Const IOTWalkForwardGUID As String = "52965981-1F30-4E54-96C4-8A01C37B4442"
    Friend Const INSBrokerCommGUID As String = "A3438974-18DE-4C0A-84DC-B03B229F2D8E"
    Friend Const IOTDPMgrGUID As String = "9406AE8E-15C5-45B6-A830-560CD8DF5780"
    Friend Const INSSymbolGUID As String = "8B8E1998-B06C-4579-B76C-A59B07C08D99"
    Friend Const IOTCotGUID As String = "C91B1D83-5C67-44B1-B606-7DCDCA6ECD23"
    Friend Const IOTCOTCommodityDataGUID As String = "61A4F781-10FC-49F7-99B1-659FDEA21852"
    Friend Const IOTSeasonalityDataGUID As String = "011E6F57-2312-406B-BA31-E1CD1308A05A"
    ''' <summary>
    ''' Guid.ToString returns lowercase hex, so New Guid(INSDPGUID).ToString() gives
    ''' b2261086-9cac-4397-9ddf-499da164badc. That string is not equal to this constant under an
    ''' ordinal String comparison, while a comparison of the two as Guid values, or a
    ''' case-insensitive string comparison, treats them as the same.
    ''' </summary>
    Friend Const INSDPGUID As String = "B2261086-9CAC-4397-9DDF-499DA164BADC"

    ''' <summary>
    ''' INSDisplaySettingsGUID, INSPlottableGUID and INSPlottableSettingsGUID hold three unrelated
    ''' values. A name that extends another, such as the Settings form, does not derive its GUID
    ''' from the shorter name's value.
    ''' </summary>
    Friend Const INSDisplaySettingsGUID As String = "4586C429-0B88-4492-AF4C-2A8DF53037C7"
    Friend Const INSPlottableGUID As String = "34B12080-8439-4FAF-8209-8953EB3F07B2"
    Friend Const INSPlottableSettingsGUID As String = "636CD16E-BE4C-4568-89BD-ADC9751A22B0"
    Friend Const INSINIGUID As String = "5D2D25D1-460A-4399-8C51-50A9A4D8338E"
    Friend Const INSIndicatorLibGUID As String = "D68A62C6-FCD5-4DA3-BCDA-69D3809A0A7E"

    ''' <summary>
    ''' Visual Basic promotes module members to the enclosing namespace, so code elsewhere in the
    ''' assembly can write IOTRTDataGUID without the modGUIDs qualifier. If another module in that
    ''' namespace declares a member with the same name, the unqualified name becomes ambiguous and
    ''' must be qualified.
    ''' </summary>
    Friend Const IOTRTDataGUID As String = "65618B81-508A-465D-8F54-5AC6E395AB54"
    Friend Const IOTDataNotifyGUID As String = "195A22CF-89F6-4D2A-AC05-CC5736490A96"
    Friend Const IOTDataNotifyTicksGUID As String = "4BEDBA0C-BC0D-42F3-B23D-93B801CB302C"
    Friend Const IOTDPGUID As String = "65C47EA5-84CD-4773-8E55-B6041CED2DD7"
    Friend Const INSTradePeriodPCGUID As String = "23E4A206-ECDD-4E7F-83C2-A6994EA3F95D"
    Friend Const IOTGraphGUID As String = "B1A53A11-0B73-4184-B978-9FB1872C87D2"
    Friend Const IOTGraphManagerGUID As String = "24FE7DBF-5598-49CC-AEBD-85FE8C65849B"
    Friend Const IOTCollectionGUID As String = "C9BDC07C-8A9C-4310-8F01-3E7776FCD371"
    Friend Const IOTPictureGUID As String = "58240FC5-11D4-40C9-95DE-E14407A30706"
    Friend Const IOTSystemPlotGUID As String = "2AF87A87-027C-44B1-9B4E-11D2D5F39DB8"
    ''' <summary>
    ''' IOTSystemPlotExGUID and IOTSignalsExGUID each hold a value different from their names
    ''' without Ex, so they are not aliases. Code that needs the Ex identifier must use the Ex
    ''' constant itself.
    ''' </summary>
    Friend Const IOTSystemPlotExGUID As String = "D661227B-9F45-4B0C-8F95-287F2ED0DBE7"
    Friend Const IOTSignalsGUID As String = "C96FCC86-2CCA-438B-8857-26CD18B1EECE"
    Friend Const IOTSignalsExGUID As String = "FCE6B438-049E-471F-8B56-4E7625B73B71"
    Friend Const IOTDownloadGUID As String = "78EAD2E6-B93F-4391-A7EE-29AA5959CA5E"

    Friend Const IOTProcessGUID As String = "D79BDB35-826E-4031-A6CF-521C51EE2CB1"
    Friend Const IOTProcessStatusGUID As String = "8680C5C3-EF5D-40CA-A2F4-9D4A166DA84E"
    ''' <summary>
    ''' IOTProcessV2GUID is likewise a separate identifier from IOTProcessGUID two lines up.
    ''' Swapping one for the other still compiles, but it changes which identifier the caller
    ''' receives.
    ''' </summary>
    Friend Const IOTProcessV2GUID As String = "CEB5DDA2-E31C-44FF-A706-E1E412D2BFB5"
    Friend Const IOTRealTimeV2GUID As String = "00C02D84-5DB2-4E6C-B04A-01340A14B7A1"
    Friend Const IOTRealTimeClientGUID As String = "4F22BF95-0293-4027-82BE-75CB822DCD91"
    Friend Const INSTimeZoneMgrGUID As String = "A77739B2-C70E-466C-B901-AF54436A923F"
    ''' <summary>
    ''' The digits 4d8c in this value are lowercase while the rest is uppercase. Parsing into a Guid
    ''' ignores case, but an ordinal String comparison against an all-uppercase copy of the same
    ''' GUID returns False. Several later values mix case in the same way.
    ''' </summary>
    Friend Const INSTimeZoneGUID As String = "5B8723E0-0A6D-4d8c-B801-297A2FF208D2"

    Friend Const INSChartGUID As String = "9F9B0396-C906-4DE2-8E73-B2F781749B3E"
    Friend Const INSChartMenuEventsGUID As String = "744C5F06-CF79-40B4-AC36-22512BE402A9"
    ''' <summary>
    ''' Despite the enu prefix, this is an ordinary String constant placed among the chart entries.
    ''' The prefix is only part of the name and gives the constant no enum type.
    ''' </summary>
    Friend Const enuChartRightClickGUID As String = "6A2B88A9-B412-43BD-B24A-363445D8EA4C"

    ''NSGEN
    Friend Const IAccount_GUID As String = "A4EBE1D2-001C-4F0D-922C-B5AEF7E72756"
    ''' <summary>
    ''' Declared Friend, so only code compiled into this assembly can read it. Another assembly that
    ''' needs one of these identifiers has to carry its own copy of the literal, and that copy must
    ''' be kept equal to this one by hand.
    ''' </summary>
    Friend Const IAccountCollection_GUID As String = "04048BCF-3B4A-4BBA-B38A-4158F20253AB"
    Friend Const IAccountEventsNotify_GUID As String = "1E9F21FF-7BEC-4D3F-8FA2-2E4D8CCDFB01"
    Friend Const IAlert_GUID As String = "9F759BE6-53C1-4E9F-ADF0-FDB073662E09"
    Friend Const IAlertManager_GUID As String = "E652775E-CD30-4785-AF35-729BB7DFAC74"
    Friend Const IAlertNotify_GUID As String = "027C8686-234D-48A9-9F74-C8264207D793"
    Friend Const IFulcrumNotify_GUID As String = "D4079321-B6E6-4302-81EA-1C8C10359365"
    Friend Const IAnalyze_GUID As String = "97815726-108A-40EC-935C-CCBC30D3A2C9"
    Friend Const IAnalyzeManager_GUID As String = "D96F8241-84FB-455F-94D3-A1DD5106AF69"
    Friend Const IBrokerClient_GUID As String = "F3E905FE-5542-443F-AAAE-35C2009B93F5"
    Friend Const IBrokerClientCollection_GUID As String = "9D3D3780-DF3C-4A3E-94A2-E63B39DDA4E7"
    Friend Const IBrokerEventsNotify_GUID As String = "8B8E2284-0A91-4DEB-AF8F-2875D26F15B5"
    Friend Const IBrokerManager_GUID As String = "F22A634E-C000-4665-8FC1-3BD7A5D85024"
    Friend Const IDataManager_GUID As String = "25812BEB-F28F-484B-8507-A71F6813FD14"
    Friend Const IGameControl_GUID As String = "9736A5F8-7801-4A60-9399-E76B3931C897"
    Friend Const ILabControl_GUID As String = "C0189155-65FA-4945-87AB-6DD8FB7C0ADA"
    Friend Const INSBrokerage_GUID As String = "3E1B8101-105E-4E9E-B57C-4F00F617067B"
    ''' <summary>
    ''' INSCollection_GUID and the earlier IOTCollectionGUID are different names with different
    ''' values. The shared word Collection does not link them.
    ''' </summary>
    Friend Const INSCollection_GUID As String = "CBA626C8-EB6A-4D0B-A834-829B68155F9C"
    Friend Const INSGenericCallback_GUID As String = "7AAC7669-0B2F-4988-B272-B7F96CDB1E61"
    Friend Const IOrder_GUID As String = "9114E6AA-C1E3-48D5-94DF-00C7E4372519"
    Friend Const IOrderNotification_GUID As String = "B32ADC29-6925-408D-B0CD-05CAF06C68AE"
    Friend Const IOrderNotificationCollection_GUID As String = "3975ABCE-A59D-460D-96FC-990025A201C4"
    Friend Const IOrderSupport_GUID As String = "D1804636-157B-42AC-A40B-DC71729642A2"
    Friend Const IOrderCollection_GUID As String = "38327153-EEF0-4AD6-A8F0-092C776788B6"
    Friend Const IOrderEventsNotify_GUID As String = "B782A965-1EDD-4924-AD8D-A13AF45A66F7"
    Friend Const IOrderHistoryList_GUID As String = "63E350B8-EDBA-406D-8670-1C268528A5FC"
    ''' <summary>
    ''' IOTAnalyzeNotify_GUID is a separate constant from INSAnalyzeNotifyGUID in the first run, and
    ''' their values differ, so the prefix and suffix style are the only things that tell them apart
    ''' by name.
    ''' </summary>
    Friend Const IOTAnalyzeNotify_GUID As String = "2463DB89-A716-46B0-9D27-1C18D6BC4D80"
    Friend Const IOTGraphNotify_GUID As String = "80D283F2-38B9-4F60-9BE6-DAADCDC11126"
    Friend Const IOTSignalWatch_GUID As String = "E9CF1AD2-B03F-43E7-8205-FF1888BFE1EA"
    Friend Const IOTUIDataServer_GUID As String = "2485D72B-F36B-49A3-AB9F-0F31E7261AA9"
    Friend Const IOTUtility_GUID As String = "5EB9CF80-F195-44B7-A91D-C1AE12896490"
    Friend Const IOrderNotificationEventsNotify_GUID As String = "64FF41BA-1AF1-4A58-A21D-B64A99B8577E"
    Friend Const IPosition_GUID As String = "B6317843-9934-4212-A8D5-DED5CD2E0EC5"
    Friend Const IPositionCollection_GUID As String = "1F94135B-F254-45B7-8BD0-459E30AA5740"
    Friend Const IPositionEventsNotify_GUID As String = "A5CCF8AF-6A5E-486E-8346-63B7E7F1232B"
    Friend Const IPositionHistoryList_GUID As String = "DA32C24A-F979-4967-B7B6-D5B7B9F30D5C"
    Friend Const IQuoteEventsNotify_GUID As String = "8BC52710-A34F-46C3-AB95-0FF880F47591"
    Friend Const IQuoteManager_GUID As String = "DCB6A80D-7E97-412F-8785-66D6686E306B"
    Friend Const IRoute_GUID As String = "EE166A99-52ED-48A8-B16C-6873D7668289"
    Friend Const IRouteCollection_GUID As String = "4E9602BE-0B44-4D35-9732-536C542DDBFA"
    Friend Const IRTManagerEvents_GUID As String = "27EF1C43-86EC-44AE-A8DA-EEDFFFAD49A5"
    Friend Const IFulcrum_GUID As String = "3FD707F5-9B0F-4C84-850C-CE8416CAA808"
    Friend Const IFulcrumManager_GUID As String = "59122FA2-DBAF-44A0-AA72-B23AB9325D3B"
    Friend Const ISeasonalityModuleBase_GUID As String = "267844E7-7D00-4d33-8A43-DE64FE8BD513"
    Friend Const ITradeCondition_GUID As String = "ECBC88E6-F72A-409F-AAC3-8E61D4215517"
    Friend Const ITradePlan_GUID As String = "9122B8B7-C512-473B-AADC-A68CCA5346DE"
    Friend Const ITradePlanTemplate_GUID As String = "53034322-38D9-4C5D-BB80-55C68311BE1E"
    Friend Const ITradePlanManager_GUID As String = "F463C9EB-5D83-4247-AA11-81A46CBC1F39"
    Friend Const ITradePlanOrder_GUID As String = "4E71BE40-9CAD-4661-8A35-74A918B8F1BA"
    Friend Const ITradePlanState_GUID As String = "9ADEF65C-C280-42FB-8272-AC8E6F146176"
    Friend Const ITradeStep_GUID As String = "A445CE8F-429D-4A26-B7C3-48435ED1091F"
    Friend Const ITradePlanEventsNotify_GUID As String = "71275B65-700A-44E0-863B-2296CE935507"
    Friend Const IWindowInfo_GUID As String = "6B32DDE9-2935-401A-88ED-E44E4CAC090E"
    Friend Const IDataStoreResult_GUID As String = "DD13216B-404D-4731-BE51-3398A9562475"
    Friend Const IProfitData_GUID As String = "9A1C91C2-7B56-4FF1-8F6F-6C204B6AB383"
    Friend Const ICommandProcessor_GUID As String = "3635820A-64F5-4B97-A539-0B544020D065"
    Friend Const IOTListBoxOwnerDrawn_GUID As String = "C77D39C5-EF6B-4F14-A50D-86A3E77F00AA"
    Friend Const IWorld_GUID As String = "179843DB-55B9-44B5-8065-2747D21E93EF"
    Friend Const IOmniScans_GUID As String = "083A6D59-E94B-4FF0-803B-317A7F1AB856"
    ''' <summary>
    ''' The 430b in this value is lowercase, as is 4d33 in ISeasonalityModuleBase_GUID above.
    ''' Matching such values against text from other sources is reliable only after both sides are
    ''' parsed to Guid.
    ''' </summary>
    Friend Const IDataServer_GUID As String = "30C6D1E1-E521-430b-8B55-EA2832E5DC77"

    Friend Const CSFDataClassID As String = "68EFAFD2-4127-40D4-BA2C-3A5A1C91B44C"
    ''' <summary>
    ''' Pairs with CSFDataClassID above and ends in ID, unlike the CBaseLib pair at the top, which
    ''' ends in Id. Visual Basic names are case-insensitive, so CSFDataClassId would still resolve
    ''' to that constant, and a new constant spelled like an existing one in a different case counts
    ''' as a duplicate name.
    ''' </summary>
    Friend Const CSFDataInterfaceID As String = "19D7092A-0F07-45E7-B4E0-7543BCF5A588"

    'ENUMS
    Friend Const enuAccountValues_GUID As String = "E532DB8B-DBEA-4D37-97F6-4712DF6B5188"
    ''' <summary>
    ''' The 'ENUMS label does not make these constants enum types. Each one is still a String that
    ''' holds a GUID.
    ''' </summary>
    Friend Const enuBarPos_GUID As String = "8B11FFA2-AE0D-4EAA-A461-46D4774C0461"
    Friend Const enuBrokerService_GUID As String = "9DBEC323-5875-4A11-A657-5CA9DD672D08"
    Friend Const enuBasketType_GUID As String = "CC8E6E8F-10D8-4A74-A062-B227C85A628E"
    Friend Const enuBoxStyle_GUID As String = "83774994-F1B1-4F9A-BBA8-4A9AA180CAE6"
    Friend Const enuCalculationMethod_GUID As String = "82024D45-AA43-4506-95A6-C057838F0EF0"
    Friend Const enuBrokerHistory_GUID As String = "4C2C286F-9C4D-413A-8F99-01C09ADF42FB"
    Friend Const enuCalculationType_GUID As String = "707E698D-A01C-4D4D-A660-27D09928350E"
    Friend Const enuChartColorScheme_GUID As String = "3A5AD5D9-F219-42FB-9FDF-82ECFEF6BB50"
    Friend Const enuChartField_GUID As String = "9D179DAD-2110-4508-909C-22ED1E3F596D"
    Friend Const enuDataChangedType_GUID As String = "DF779C99-0241-4456-B9FD-CBB6F5AFFD35"
    Friend Const enuDPCalculationType_GUID As String = "1F4EB270-65A6-485D-A921-15E76FCF2D9D"
    Friend Const enuErrorCode_GUID As String = "68D51B7B-1053-46E8-8A65-9D8961EFAD2A"
    Friend Const enuFieldType_GUID As String = "14C4DF29-0EE4-4BFD-B3A4-657189BACACC"
    Friend Const enuGraphProp_GUID As String = "0032A4FB-71C2-4E2D-9330-540EFF0DB2A6"
    Friend Const enuGraphType_GUID As String = "3AE4B870-8717-4505-86E8-F8AF1537278E"
    Friend Const enuAITrain_GUID As String = "63241241-7D35-440B-9A29-B88185276EBB"
    Friend Const enuChartType_GUID As String = "12FDB3F4-04FC-4C1A-9412-F736A977B536"
    Friend Const enuDirection_GUID As String = "C9A018CA-B9F5-4904-8FC8-1E2EF665A4E7"
    Friend Const enuDPConfirmation_GUID As String = "EE927BFE-EAD8-4014-8044-4C4B82C51872"
    Friend Const enuField_GUID As String = "304E9E63-CD2F-4E19-9812-E017ECE71DF7"
    Friend Const enuFillStyle_GUID As String = "32380EF6-3F99-480A-80E1-CDAC96AF2D0E"
    Friend Const enuKeyMasks_GUID As String = "D5FF233E-05EA-4F1B-8023-0156C3D7B5C2"
    Friend Const enuLineStyle_GUID As String = "F8BB14F2-3034-469C-B463-5C26E895C2CD"
    Friend Const enuLockType_GUID As String = "EFE73571-F3CA-4D16-9471-8B5E239101CC"
    Friend Const enuIndicatorType_GUID As String = "6A2E4A8C-B73F-414F-A50B-A2C87BC65D65"
    Friend Const enuLineFlags_GUID As String = "1CD93345-B82A-405B-A54E-1758CFFEEB64"
    ''' <summary>
    ''' Both the enu and enum prefixes occur in this run, and names must match in every letter apart
    ''' from case. So enumAcceptableSignals_GUID exists, while a guessed enuAcceptableSignals_GUID
    ''' does not.
    ''' </summary>
    Friend Const enumAcceptableSignals_GUID As String = "8E36F1AE-B894-4D50-B57E-D6CA544CCBC4"
    Friend Const enumCalculationArrayType_GUID As String = "5143B7C3-AAFC-4B7E-8FA9-87303DCF40F9"
    Friend Const enumNotifyPriority_GUID As String = "9BB1065A-2B2F-4A34-A606-9F0714FF4938"
    Friend Const enuMode_GUID As String = "41FE21DA-26D3-4F20-8FB9-9EBB899B1E12"
    Friend Const enuMouseButtons_GUID As String = "A7DCF10B-5732-4165-B495-0E8B5463C63A"
    Friend Const enumShutdownMethod_GUID As String = "4FD558EE-D947-42EB-A013-2DB444B79048"
    Friend Const enuNeuralNetworkPass_GUID As String = "3B789035-14AA-4336-A742-6F9A6F8F8DC5"
    Friend Const enuAnalyzedStrategies_GUID As String = "990E4DC3-E268-4628-8ACD-2FBB0D6BB915"
    Friend Const enuOrderModification_GUID As String = "E6F2C6E0-2C58-4A94-B982-F8980A11D70E"
    Friend Const enuOrderTransactions_GUID As String = "DABF04FB-C188-4132-9046-F60B1040E2AF"
    Friend Const enuMousePointers_GUID As String = "65E80AE1-9236-4B77-8A1F-81E0E6B5F38F"
    Friend Const enumVBAScriptType_GUID As String = "0F8EE861-86DF-4A9F-8DFC-05198552149E"
    Friend Const enuNSTimeZone_GUID As String = "4207A3D6-98EA-4900-98DD-B35562A33478"
    Friend Const enuParamType_GUID As String = "DC2345F5-5F69-4BF5-AFAD-ABB3B9430B08"
    Friend Const enuPatternPower_GUID As String = "84AE24E7-7DF7-4158-BD5F-ED66BB6FD0F1"
    Friend Const enuPCDChartZone_GUID As String = "9B143C93-C5E8-460B-A35E-6CB119186FAA"
    Friend Const enuPCDGraphMode_GUID As String = "FFA00856-1D8D-4C5C-BE90-7950F4A1C0DC"
    Friend Const enuPeriodicity_GUID As String = "AFFC7AB4-2C1F-45B7-A5A0-41FF0E6F814C"
    Friend Const enuPlotScale_GUID As String = "F24AF561-0093-4948-8711-48E515CD541A"
    Friend Const enuPriceScalePosition_GUID As String = "90F8C9EA-A59A-488E-9F95-4A1623FFD63A"
    Friend Const enuPriority_GUID As String = "1456AD69-1C08-4CE4-AD17-66CCE3892655"
    Friend Const enuReportTypes_GUID As String = "A2306169-4BD5-4B17-8A16-FF1FE0906E35"
    Friend Const enuPlaceOrderResult_GUID As String = "B7634CEB-6A0C-403D-BAE5-1C589A2D06D7"
    Friend Const enuPCDDrawMode_GUID As String = "94585947-C3BC-4AC9-8F3E-BFB119BBBB53"
    Friend Const enuPlotType_GUID As String = "9213C110-4ADD-4DF3-9C7D-58EAEF2B0A70"
    Friend Const enuRecalcChart_GUID As String = "7A270BDA-8462-48B4-A5E8-9C4CD81728E5"
    Friend Const enuRTStatistic_GUID As String = "DF655AEC-6135-4C52-B6AA-FA2A4C8C79A2"
    Friend Const enuService_GUID As String = "4E7D9E18-6F03-497A-9B58-E44FF155E519"
    Friend Const enuSignalSign_GUID As String = "DC763D35-ED87-449A-B595-D92039F6907F"
    Friend Const enuSymbolClass_GUID As String = "5A2C50EE-8D14-41EC-B26B-84722EC7C2D5"
    Friend Const enuSystemClass_GUID As String = "F0271879-FD2E-48C3-8726-B22F8AFFC67F"
    Friend Const enuTerm_GUID As String = "66DB1642-1EDA-4B4D-A2DF-070139A469D9"
    Friend Const enuSystemSignalsMethod_GUID As String = "C83C2DF3-25B8-47C9-A5BB-A5CE12D6FD74"
    Friend Const enuTextAlign_GUID As String = "CFC5AA31-A194-4DCF-8FB2-D1D66FB4E474"
    Friend Const enuTrackType_GUID As String = "18D9817F-3016-4C92-9E38-F95A011F3F8B"
    ''' <summary>
    ''' Entries in a run are not in alphabetical order, and the compiler gives their order no
    ''' meaning. A new constant can therefore go anywhere in its group without affecting the others.
    ''' </summary>
    Friend Const enuVotingStrategy_GUID As String = "9847B6E2-9C6C-447A-8F10-7E8B2A7516CB"
    Friend Const enuZOrder_GUID As String = "C910BCE7-F009-438B-8D3C-933F39FBC1A5"
    Friend Const enuOrderTimeFrame_GUID As String = "30E9A36A-D43F-4999-AE4E-E5FDD5776E0F"
    Friend Const enuPatternDirection_GUID As String = "F9F23CA4-2E07-4A8A-A548-272128BB379A"
    Friend Const enuPatternType_GUID As String = "45CA25E1-C980-496C-92DC-5D56146BF6CC"
    Friend Const enuPCDPalette_GUID As String = "D5DEEDD6-0440-4D71-A528-E4F14937EE96"
    Friend Const enuPriceUnit_GUID As String = "94CD6922-90E4-4084-9192-B58B0F279984"
    Friend Const enuRTStartup_GUID As String = "27E5DC7E-48D9-4067-BABF-A55EF7D97D46"
    Friend Const enuSignals_GUID As String = "173EC311-9AAB-43C7-B920-7EF5478F24E4"
    Friend Const enuSymbolType_GUID As String = "86F8756B-2ED8-4979-9246-8640BEA7B9D2"
    Friend Const enuSystemPlotType_GUID As String = "880701D8-73FC-4C03-A338-2A453124DCB6"
    Friend Const enuTextFormat_GUID As String = "D2BBA974-D95F-4E1D-A418-3AB11F920758"
    Friend Const enuVBACompileProject_GUID As String = "C39E0E03-3849-47D2-905B-A065FCB5B199"
    Friend Const ScrollDirection_GUID As String = "5EB356E7-C86B-4D78-B58A-F749E98C110F"
    Friend Const enuRTStatusCode_GUID As String = "119CCFEB-490B-4F03-AADD-50D27FBBE5CA"
    Friend Const enuStops_GUID As String = "0DC1D9D2-B2C0-40DA-BB08-F87D71E536BE"
    Friend Const enuSystemPalette_GUID As String = "A6F80CAD-C4CE-4C96-B96C-9547F2D3B84B"
    Friend Const enuTestPeriodType_GUID As String = "D4BD151A-ACBF-45A9-99F8-CCFCD91A88F8"
    Friend Const enuUnitType_GUID As String = "A48E763D-67AF-41E3-B522-E43143839E2D"
    Friend Const GivenProperty_GUID As String = "307C7CA5-EFE7-4882-AAD0-D587D32A56E1"
    ''' <summary>
    ''' This is the last entry before the second header marked nsgen, which is in lowercase.
    ''' Comments are ignored by the compiler, so these headers place no rule on the values that
    ''' follow them.
    ''' </summary>
    Friend Const enuGlobalCurrencyIndicator_GUID As String = "B827F689-969F-46E5-B278-D0D8051D8C1A"

    ''nsgen
    Friend Const enuAccountType_GUID As String = "FC8D7E41-46C6-47DC-8AEA-0509127BD405"
    ''' <summary>
    ''' Because these are Const rather than ReadOnly fields, each can be given as an attribute
    ''' argument, which Visual Basic requires to be a constant expression. Turning one into a
    ''' ReadOnly field would break any such use at compile time.
    ''' </summary>
    Friend Const enuAlertStatus_GUID As String = "D8CE6059-58DD-4349-8865-2E5F9EE8BA6C"
    Friend Const enuAlertType_GUID As String = "4C47D8FA-D5BC-42FC-AF65-9B67054089C3"
    Friend Const enuAnalysisChangedType_GUID As String = "27F40381-9FD3-4116-B69A-0C4A4146D9CE"
    Friend Const enuCheckState_GUID As String = "5867D0C5-9F17-47BA-9AEA-A26BFBA5FAE4"
    Friend Const enuCommissionReference_GUID As String = "A6154F76-9010-4BB4-A0C5-D1507112EC93"
    Friend Const enuConditionType_GUID As String = "D1D44B7D-0D15-4238-976C-51EB465A825D"
    Friend Const enuEntryType_GUID As String = "B793BE5B-D19E-4F97-ABF6-9FA39B45F0D4"
    Friend Const enuMarketSide_GUID As String = "EDA03A06-8C55-42CB-A25A-D9F8E5916385"
    Friend Const enuFulcrumTradeRule_GUID As String = "94FE18DB-8D76-4264-917D-A3DF68D70867"
    Friend Const enuFulcrumArmedRule_GUID As String = "EC0D1306-3891-4F04-8F7D-32F4E5476F80"
    Friend Const enuFulcrumTradeCondition_GUID As String = "820F3D80-86D7-40FA-B642-924E6DF90DA4"
    Friend Const enuFulcrumState_GUID As String = "43C44F23-14B4-43FF-9BD0-E780C83FD261"
    Friend Const enuOrderAction_GUID As String = "AD6B80B2-A8FE-48DD-85E7-4F8C8897AC94"
    Friend Const enuOrderEvent_GUID As String = "1FFDA917-5D3F-4A18-87A0-8A73DB745F87"
    Friend Const enuOrderType_GUID As String = "F2345DAF-D0A5-4475-975C-CBA517D645E9"
    Friend Const enuOffsetDirection_GUID As String = "96B9CD8A-0B49-4C35-8FD7-A3F4427201BE"
    Friend Const enuOffsetUnit_GUID As String = "7196EFCC-5E95-4A15-A4DF-5564427073C1"
    Friend Const enuPutCall_GUID As String = "68250360-CD0C-44EC-9608-09F8C757D6A0"
    Friend Const enuQuoteService_GUID As String = "3AFB5285-EAE1-4E80-A6B4-E0C1AACB15C8"
    Friend Const enuSDKCollectionType_GUID As String = "F81F258F-7570-400D-A950-37B2CC961CD3"
    Friend Const enuTaxType_GUID As String = "36B3C6AA-F1F1-424F-8AA9-C0436CC79BEB"
    Friend Const enuTimeInForce_GUID As String = "4BFAF62E-C1D8-44E5-8CBA-684536056950"
    Friend Const enuTransactionType_GUID As String = "6C99F384-7E19-4790-8FB4-8439E1D45914"
    Friend Const enuTSType_GUID As String = "03C480F1-2440-4F91-9484-1B259629992B"
    Friend Const enuValidationError_GUID As String = "C0504E48-0F4B-49AA-8E9C-597E84174393"
    Friend Const enuVirtualType_GUID As String = "386F35CF-37CC-429F-A658-534068FF6A8E"
    ''' <summary>
    ''' Two Guid values built from this string and from its lowercase form compare equal with =. For
    ''' example, New Guid(enuVolumeType_GUID) = New Guid(enuVolumeType_GUID.ToLowerInvariant()) is
    ''' True.
    ''' </summary>
    Friend Const enuVolumeType_GUID As String = "63080006-AE24-4DC9-8FA5-76EAD266124F"
    Friend Const enuSimulationPeriod_GUID As String = "4FAD13F9-5891-4158-BB63-6FBB0FA78332"
    Friend Const enuSymbolSource_GUID As String = "FF72EE85-F1CE-40AA-8434-ED8BF03ECC57"
    Friend Const enuAllocationMode_GUID As String = "8783A599-A02B-40E8-BACF-845D5A73873F"
    Friend Const enuPositionUnit_GUID As String = "54C0741B-1F2D-4C32-8DDA-C6C8FC3DAE1A"
    Friend Const enuCommandId_GUID As String = "2AEEDE4F-77ED-4914-831F-1C869F90B972"
    Friend Const enuDrawCommand_GUID As String = "9A080F0C-6B22-439C-A42F-58D774D6522D"
    Friend Const enuProfileMode_GUID As String = "BB245ABB-7BDA-4DD0-9C03-D33BF5B4A2FC"
    Friend Const enuProfileType_GUID As String = "90054F50-C8AE-4351-8394-CB9C7A9E521F"
    Friend Const enuEntryCalcOptions_GUID As String = "4B1E3D9C-972D-47E8-8322-B6A60C3E1CCB"
    Friend Const enuOwnerDrawn_GUID As String = "F5ED9179-0F4E-46A1-80F3-031468C74218"
    Friend Const enuScanList_GUID As String = "1B0752EA-EF85-4C5C-B62D-409A691873D2"
    Friend Const enuSymbolCommand_GUID As String = "482EF028-2F39-40C9-8788-7AD1A64D06C2"
    Friend Const enuSymbolTestPriority_GUID As String = "57AA0F2A-5E65-49EF-BFD5-A17F4A44806E"
    Friend Const enuProcessRequire_GUID As String = "92FE35EE-B602-4A27-A5DA-335D78386484"
    ''' <summary>
    ''' Guid.TryParse on this value returns True and fills its result argument. On a string with a
    ''' hyphen group missing, it returns False and sets the result to Guid.Empty, so a damaged entry
    ''' can be detected without an exception.
    ''' </summary>
    Friend Const enuReleaseType_GUID As String = "BBE63F24-86F8-4CCF-BCE3-E4ACA14C655F"

    'TYPES
    Friend Const TSTATS_GUID As String = "76621C8B-8E43-48EF-A4F7-4660FA1B8CC9"
    ''' <summary>
    ''' TSTATS_GUID is all capitals before its suffix, while tTrendLine_GUID below starts with a
    ''' lowercase t. Since names ignore case, adding a TTrendLine_GUID would clash with the existing
    ''' one.
    ''' </summary>
    Friend Const tTrendLine_GUID As String = "F8F99C4E-FF3B-423D-8FDA-509A624B8A08"
    Friend Const TypeOrderRec_GUID As String = "AF98DF72-6406-46C5-8B9F-6971D3B55D34"
    Friend Const TypePatternData_GUID As String = "3A0CEEC1-2030-4A15-A112-CDC1E6097602"
    Friend Const TypePlotTemplate_GUID As String = "CF886B9F-B506-44AA-BAD4-5998E2077CD8"
    Friend Const TypeSymbolInfo_GUID As String = "9226F461-800D-4826-BDA5-362219393226"
    Friend Const TypeResult_GUID As String = "0F7EAD14-7834-4B8A-866D-323427C07044"
    Friend Const TypePatternResult_GUID As String = "30AD5038-36EF-4317-B010-B155D635E0ED"
    Friend Const TypeAnalyzeSettings_GUID As String = "84AD1408-D8A6-4B17-981E-ECA00DBBD638"
    Friend Const tSymbol_GUID As String = "E3407891-4082-43B7-A820-63B0B0642229"
    Friend Const TypeSysStats_GUID As String = "BF53681C-D034-4768-AC67-F41938420C7C"
    Friend Const TypeTradeCommissions_GUID As String = "E35EE808-4DDA-4AE5-A847-5C699C4990C4"

    ''nsgen
    Friend Const TypeAccountTransaction_GUID As String = "E598556A-535E-477D-813B-1B863D2A818F"
    Friend Const TypeAccountCommission_GUID As String = "23F84133-5E66-4BF5-A49D-EDF385D89704"
    Friend Const TypeLevel2Quote_GUID As String = "98F772C4-A01B-4667-8D1E-F03FE9D51512"
    Friend Const TypePositionTransaction_GUID As String = "A9189ACB-5790-4D04-BD49-C5E3E122E51B"
    Friend Const TypeQuote_GUID As String = "4C2F875F-4AE2-419E-A6B3-2D803AFA13B8"
    Friend Const TypeTradePlanState_GUID As String = "C8FF2CD1-7A8C-4405-9064-0C2F79B9B561"
    Friend Const TypeTSQuote_GUID As String = "CA6C3B30-6E7C-41E5-94D8-0ACBF2AEBA31"
    Friend Const TypePlaceOrderDetails_GUID As String = "6D4173F5-3EE6-4008-AFCC-2A78CF588C3E"
    Friend Const TypeExitInfo_GUID As String = "F88C237F-0C5A-4575-8364-3DA310CB755B"
    ''' <summary>
    ''' The 'TYPES header appears twice in the module, and so does 'ENUMS. All entries share one
    ''' module scope, so a name used under the first header cannot be reused under the second.
    ''' </summary>
    Friend Const TypeSimulationParams_GUID As String = "E36106D3-8C9C-4BC3-84B8-9B92B94AAC35"

    ''' <summary>
    ''' The HotStrategyFinder names share a stem, but each holds its own value and none is computed
    ''' from another. Renaming or removing one leaves the rest unchanged.
    ''' </summary>
    Friend Const TypeHotStrategyFinderSettings_GUID As String = "A1A0FED9-CB86-4EDD-ACC2-0AA010CE20C2"
    Friend Const TypeStrategyRecord_GUID As String = "FB7EB000-BF0D-4909-9C79-C9FED964F0F3"
    Friend Const TypeHotStrategyFinderStats_GUID As String = "E22A00DC-DA8C-4C30-9B58-E09D40DA045D"
    Friend Const TypeHotStrategyFinderResults_GUID As String = "4FC955B1-ECD1-4A41-A699-0A233A281627"
    Friend Const TypeHotStrategyFinderBin_GUID As String = "748798B2-C98D-449C-A134-6164EF20C224"
    Friend Const TypeHotStrategyFinderRunResults_GUID As String = "4314C3CC-6A44-43CB-874E-01B847CA46DA"
    Friend Const tScale_GUID As String = "52FF1C7F-0D1B-41B1-BFD7-1D0551169CA0"
    Friend Const TypeUserScale_GUID As String = "FC45B2F0-F671-43BB-8358-374E5E76DAA3"

    'CLASSES
    Friend Const COrderStrategy_GUID As String = "6B26EF63-BDC3-4F6C-97BC-0C7A90B51324"
    ''' <summary>
    ''' Constants cannot be changed at run time, so these values are fixed for the life of the
    ''' build. Code that needs a different identifier for one run must obtain it from somewhere
    ''' other than this table.
    ''' </summary>
    Friend Const COrderTradePlan_GUID As String = "8052D146-C670-4284-9B21-70B201224900"
    Friend Const CEquityParameters_GUID As String = "58903F6E-EB3D-47C8-A4CF-CE7545C11C51"
    Friend Const CEquityOrder_GUID As String = "77C1635E-0430-4830-8F1F-310FFA4296E6"
    Friend Const CEquityStatistics_GUID As String = "39B92373-FAB3-4DA1-A5EB-B169F788D8F0"
    Friend Const CEquityRunDetails_GUID As String = "DA2BBDC4-86B9-4AE0-A8E3-334D4DD665CC"
    Friend Const CEntryDetails_GUID As String = "EEE58311-00AB-44D9-AADA-90739BF0383A"
    Friend Const CChromosome_GUID As String = "E91B8246-688E-4831-9A92-E5A6249B5FAE"
    Friend Const CPNFBox_GUID As String = "E888FC02-D580-4D89-A9A9-BD8FF96B34EE"
    Friend Const CPNFColumn_GUID As String = "E62D0FF1-53DD-4047-98F7-2B1BF05861CA"

    'ENUMS
    Friend Const enuGroupVotingMethod_GUID As String = "DBD0D1BC-78C5-4191-9E0E-EACE6FA7B3F0"

    'TYPES
    Friend Const TypeGroupTraderSettings_GUID As String = "0BCC5E75-A2C0-4643-9742-BC22271E2008"

    ''' <summary>
    ''' These last entries follow no group label and mix the enu, Type, t_ and ctl prefixes. The
    ''' same rules on format, case and uniqueness apply to them as to the labelled groups.
    ''' </summary>
    Friend Const enuTrendlineProp_GUID As String = "7AC1CD22-7CED-46B2-8AC0-3C25A8398B41"
    Friend Const enuFulcrumProp_GUID As String = "3C56005A-CBBF-4D0D-B8DA-1B8583323E80"
    Friend Const TypePoint_GUID As String = "A95D2C8A-624F-418E-BBA8-3E012AC848B3"
    Friend Const t_RTFieldChange_GUID As String = "DA6857E7-0571-43E1-9762-1B34EE235DE1"
    Friend Const TypeBarInfo_GUID As String = "3823CD90-4E1C-436E-A635-055C1BE85CE4"
    Friend Const TypeQuoteInfo_GUID As String = "CE238356-1317-4492-8A8E-FE6E6B602188"

    Friend Const enuChartSpeed_GUID As String = "6063E9ED-EA08-42F4-AE38-2B5A1513B600"
    Friend Const enumRunType_GUID As String = "BF098B70-94EF-491A-ACCA-EB1698FF3232"
    Friend Const enuTradeTypes_GUID As String = "D58A05CF-AABB-461B-BC15-F1B47CF31F5B"
    Friend Const enuListRunOptions_GUID As String = "63ACA2E0-7FE2-43CE-86B9-9CD128AD7B37"
    Friend Const enuStrategyExitType_GUID As String = "632AE236-CAF1-4DEB-AE3D-2BC2A436C53B"
    Friend Const enuStrategyOptimizationType_GUID As String = "9A8F29A5-F06B-4F19-BF08-30A6BB8D16C9"
    Friend Const enuPortSimCompareField_GUID As String = "C0020746-858B-4647-AF78-FD514B9F85E8"
    ''' <summary>
    ''' typePortSimCompareField_GUID differs from enuPortSimCompareField_GUID on the line above only
    ''' in its prefix, yet the two values are unrelated. Picking the wrong one still compiles and
    ''' yields the other identifier.
    ''' </summary>
    Friend Const typePortSimCompareField_GUID As String = "DC1D9469-AD13-4CA9-8412-39F20943D6BF"
    Friend Const enuPivotPointType_GUID As String = "4521D0AE-DBB1-4745-B1B5-047D39DFB2FD"
    Friend Const TypeSortRecord_GUID As String = "91A44286-C450-45B2-AA5F-97493861B11F"
    Friend Const enuSortType_GUID As String = "342C770D-9A5C-45DC-B29F-3759508B46AE"
    Friend Const enuPrice_GUID As String = "A3A2FBCD-6426-4863-9890-52F0B1A03759"
    ''' <summary>
    ''' Several values from enuFLGrid_GUID onward have lowercase letters in the third group (4d46,
    ''' 462f, 4d43, 49c0, 4af0). Raw string matches against uppercase copies of these GUIDs
    ''' therefore fail, while comparisons as Guid values succeed.
    ''' </summary>
    Friend Const enuFLGrid_GUID As String = "13C8A910-8499-4d46-9907-7C3DADB917D8"
    Friend Const enuDeleteData_GUID As String = "15B94E9F-6FAF-462f-A75C-58D65CFFF65B"
    Friend Const enuImportType_GUID As String = "323BA620-03C0-4d43-805D-C9BC761C8588"
    Friend Const enuSignalAlertDirection_GUID As String = "A7878C17-68B4-4949-86FE-76BD652C0786"
    Friend Const TypePatterinfo_GUID As String = "3662DE76-FB58-49c0-8A6D-021712D21892"
    Friend Const TypeCCSymbol_GUID As String = "EB06B546-326F-4af0-A223-6CC77C6147D2"
    Friend Const ctlBase_GUID As String = "6E452921-21A5-4119-AED7-F6CBB1807F96"
    Friend Const ctlNSListViewExtended_GUID As String = "D0434F81-5C91-4CD0-9194-31255F4ED036"
    ''' <summary>
    ''' Written without As String, like ASSEMBLY_GUID at the top, and still typed String by its
    ''' literal. A constant added after it follows the same Friend Const form and the same format
    ''' rules.
    ''' </summary>
    Friend Const ctlVB6UserControlBase_GUID = "8BDDD4AC-3EBA-45F9-A2DF-999C090C5FC1"


End Module
