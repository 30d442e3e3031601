Option Strict Off
Option Explicit On

''' <summary>
''' Holds the fixed identifiers for the suite's interfaces, enumerations, structures, classes, forms
''' and controls. Each value is a 36-character GUID string in 8-4-4-4-12 hex grouping without
''' braces, which is the form System.Guid parses. Every value must stay unique across the whole
''' module, or two components would share one identity and a lookup by that identifier could not
''' tell them apart.
''' </summary>
Module modGUIDs
	''' <summary>
	''' This is the same text as the Namespace block that encloses this module, so a rename of the
	''' namespace has to be made here too or the two will disagree.
	''' </summary>
	Friend Const BASE_NAMESPACE As String = "DravoNo"
	''' <summary>
	''' The members are Friend, so only code in this assembly can name them. Any other assembly that
	''' needs one of these identities has to carry its own copy of the value, and a change here must
	''' be matched wherever the value is repeated.
	''' </summary>
	Friend Const ASSEMBLY_GUID As String = "13C50AAE-AB76-4A76-9521-285FE3FC3DB0"
	''' <summary>
	''' A class and its interface get two different identifiers. Reusing one value for both would
	''' give the class and the interface the same identity.
	''' </summary>
	Friend Const CBaseLibClassId As String = "AF4BFFC4-A705-4779-8A92-A2073ED4888C"
	''' <summary>
	''' This is the interface half of the pair started by CBaseLibClassId. The two values differ
	''' from the first group on (D245F72C against AF4BFFC4). Code that needs the interface identity
	''' must name this constant; the class constant gives a different Guid.
	''' </summary>
	Friend Const CBaseLibInterfaceId As String = "D245F72C-2D01-446C-9E4C-4646A5A0C0D5"
	''' <summary>
	''' The globals type uses the same class and interface pairing as the base library entry above,
	''' with two values that appear nowhere else in the module.
	''' </summary>
	Friend Const CGlobalsClassId As String = "6F23F0DF-DD7F-4211-BC9C-FD30D3B9FD07"
	''' <summary>
	''' Because this is a Const, the compiler copies its text into each place that names it. A
	''' reader of the compiled code sees the literal string, not a reference to this module.
	''' </summary>
	Friend Const CGlobalsInterfaceId As String = "ABA58348-4A00-4A3A-90A0-9CF1249C481C"
	'Interfaces
	Friend Const INSAnalyzeNotifyGUID As String = "13334F63-ECF3-4523-9935-59D48F643A04"
	''' <summary>
	''' A Const String counts as a constant expression, so it can be passed as an attribute
	''' argument, and attribute arguments accept nothing else. Turning any entry here into a Shared
	''' ReadOnly field would stop every such use from compiling.
	''' </summary>
	Friend Const INSDisplaySettingsGUID As String = "5F355311-CC21-4DB5-A0AD-951AF394145D"
	''' <summary>
	''' Identifiers here are fixed once in use. Anything registered or stored under an old value
	''' will not be found under a new one, so a value is never edited in place.
	''' </summary>
	Friend Const INSDPGUID As String = "3DBFF6BF-EE66-4A9E-932F-935094486069"
	''' <summary>
	''' The value is grouped as A8E4E8C3 (8 digits), B02C (4), 4C7E (4), AC04 (4) and 12C7AEA03BC5
	''' (12). That makes 32 hex digits plus 4 hyphens, so 36 characters. If any group has the wrong
	''' length, New Guid on this text throws a FormatException instead of returning an identity.
	''' </summary>
	Friend Const INSIndicatorGUID As String = "A8E4E8C3-B02C-4C7E-AC04-12C7AEA03BC5"
	''' <summary>
	''' The names in this first block end in "GUID" with no underscore, while most later blocks end
	''' in "_GUID". A reference must match the declared name apart from letter case, so the suffix
	''' cannot be changed here without changing every place that names it.
	''' </summary>
	Friend Const INSIndicatorLibGUID As String = "A7EAF8A3-0888-4647-AA30-D89DA37A5997"
	''' <summary>
	''' Guid.ToString() writes lowercase hex, so New Guid(INSLoadSaveGUID).ToString() yields
	''' "90064b81-9ab1-...". An ordinal string comparison of that text against this constant returns
	''' False, yet the two parse to equal Guid values. Compare these identities as Guid values or
	''' keep both sides in this upper-case form.
	''' </summary>
	Friend Const INSLoadSaveGUID As String = "90064B81-9AB1-4050-AC8F-AF1F2D909152"
	Friend Const INSMeasureGUID As String = "6F391B33-03BE-424E-9E55-B766FF5CC6C1"
	Friend Const INSMouseGUID As String = "D23EFC1F-F0BD-4E8E-92C9-3DE3EFC9909A"
	''' <summary>
	''' INSMouseGUID, INSMouseCBGUID and INSMouseFormGUID share a name root, but their values
	''' (D23EFC1F, A1E988A2, AC5E5310) have nothing in common. None of the three can be worked out
	''' from another.
	''' </summary>
	Friend Const INSMouseCBGUID As String = "A1E988A2-45DD-4EE4-9CE2-7E8DFBEB9476"
	''' <summary>
	''' A braced form such as "{AC5E5310-...}" is 38 characters long. It parses to the same Guid as
	''' this 36-character text but does not equal it as a string.
	''' </summary>
	Friend Const INSMouseFormGUID As String = "AC5E5310-FD8B-4CC2-B4CA-E9461039A07A"
	Friend Const INSPlottableGUID As String = "2F2F6BB8-5CA6-41D0-AF04-45ECC39284BA"
	Friend Const INSPlottableSettingsGUID As String = "74D63D15-11CE-4CDF-80E3-85C56A467393"
	''' <summary>
	''' Four separate constants carry this name root: INSStopsGUID (B4F15D1F), INSStopInfoGUID
	''' (0628C8EF), TypeStopInfo_GUID (8ED5C790) and enuStops_GUID (D3DC732E). Picking the wrong one
	''' by name yields a valid but unrelated identity, and nothing at compile time flags it.
	''' </summary>
	Friend Const INSStopsGUID As String = "B4F15D1F-E655-431E-AFD3-F63A0480D4E5"
	Friend Const INSStopInfoGUID As String = "0628C8EF-6ABB-475E-B3EC-AAA1AECC19FC"
	Friend Const INSStrategyBlockGUID As String = "03F01972-0876-4012-9041-FD417D8491B0"
	Friend Const INSVoteLineGUID As String = "62C41626-194C-4200-8401-C25188839A26"
	Friend Const INSVotingSignalsGUID As String = "03102324-A61D-4842-AF44-3D8481180C9C"
	''' <summary>
	''' IOTDataNotifyGUID and IOTDataNotifyTicksGUID are two independent values (30D1657E and
	''' 92567106). The longer name does not extend the shorter one's value in any way.
	''' </summary>
	Friend Const IOTDataNotifyGUID As String = "30D1657E-FF94-46B6-8D6E-AA115DC4F4F2"
	Friend Const IOTDataNotifyTicksGUID As String = "92567106-F741-4E4C-8610-CF7A57A7B793"
	Friend Const IOTRTDataGUID As String = "A5D5CF7D-9329-41E2-9E3F-B5FDAC88E1B1"
	Friend Const IOTSystemGUID As String = "4A44439C-32E8-4512-93DE-0710450FDCA5"
	Friend Const IOTTestingGUID As String = "57F281DC-CBB2-432B-8E49-7AC0EF04F785"
	''' <summary>
	''' The third group here starts with 4 (4BAB) and the fourth with 8 (8526). That is the layout
	''' of a randomly generated GUID, such as Guid.NewGuid returns.
	''' </summary>
	Friend Const IOTVBAScriptNotifyGUID As String = "9D69FA0F-5A4E-4BAB-8526-3B99677BC1E2"

	''' <summary>
	''' Blank lines and grouping are only for reading. The order of constants in a module has no
	''' effect, so entries can be moved freely without changing any identity.
	''' </summary>
	Friend Const INSCalculationsGUID As String = "F4C3B231-06E8-47BF-A663-01148063BC8F"
	''' <summary>
	''' IOTCOTCommodityDataGUID and IOTSeasonalityDataGUID sit side by side and follow the
	''' no-underscore suffix of the block above. Their values (2481954E, F750241E) are unrelated.
	''' </summary>
	Friend Const IOTCOTCommodityDataGUID As String = "2481954E-88BB-47A8-A3AE-0C45DAFFA6FA"
	Friend Const IOTSeasonalityDataGUID As String = "F750241E-A19F-4193-A590-E9E2F1DD7F37"
	''' <summary>
	''' Three names carry the DP root with different prefixes or endings: INSDPGUID (3DBFF6BF),
	''' IOTDPGUID (9967D620) and IOTDPMgrGUID (D8E40272). The prefix is part of the name, so each is
	''' a separate constant with its own value.
	''' </summary>
	Friend Const IOTDPGUID As String = "9967D620-2673-4552-AC04-7A7A54F31983"
	Friend Const INSTradePeriodPCGUID As String = "49DAA423-B829-4D9D-90BC-C1C8D88FDA9F"
	Friend Const IOTGraphGUID As String = "EEDEB244-0675-4279-9C28-807FBEF080C5"
	Friend Const IOTGraphManagerGUID As String = "B9D542F4-4736-43D3-B11C-85AEAC652A68"
	Friend Const IOTPictureGUID As String = "442785E2-5D22-46B5-806B-71D8A0869837"
	Friend Const IOTSystemPlotGUID As String = "11C0210E-401D-4B72-A83E-7929D812C6FD"
	''' <summary>
	''' The Ex name is a separate constant whose value (94E2BB52) shares nothing with
	''' IOTSystemPlotGUID (11C0210E). The two identities cannot stand in for each other.
	''' </summary>
	Friend Const IOTSystemPlotExGUID As String = "94E2BB52-6704-4809-AF4F-DF77DB1F3BE6"
	Friend Const IOTSignalsGUID As String = "C4A7F61F-0EC3-407E-B23A-5CF1F72A5235"
	''' <summary>
	''' IOTSignalsExGUID (2BE416EA) and IOTSignalsGUID (C4A7F61F) are paired the same way as the
	''' SystemPlot entries just above: a separate Ex name with a value of its own.
	''' </summary>
	Friend Const IOTSignalsExGUID As String = "2BE416EA-41C1-42B6-B81B-94E5B51AEB21"
	Friend Const IOTDPMgrGUID As String = "D8E40272-146B-46A7-8D73-A1E0B1BA6EB6"
	Friend Const INSSymbolGUID As String = "F5A62C02-7558-459E-9847-62514EB39261"
	Friend Const IOTDownloadGUID As String = "BAB53B7C-A1FE-48A3-912F-AB7B209787FD"

	Friend Const IOTProcessGUID As String = "826483B4-C47C-4454-8575-F29D0C8A1726"
	Friend Const IOTProcessStatusGUID As String = "7C552F83-558C-40A4-935E-E0BAC278169D"
	''' <summary>
	''' The V2 name gets a value of its own (AD15BF31) that has no link to IOTProcessGUID
	''' (826483B4). Code asking for one identity will not match the other.
	''' </summary>
	Friend Const IOTProcessV2GUID As String = "AD15BF31-2985-49A6-8641-871F6234C6A6"
	''' <summary>
	''' IOTRealTimeV2GUID (405AB297) and IOTRealTimeClientGUID (6EEE112A) are independent, so each
	''' name fixes exactly one identity.
	''' </summary>
	Friend Const IOTRealTimeV2GUID As String = "405AB297-97B9-4211-B1C1-972657B638D1"
	Friend Const IOTRealTimeClientGUID As String = "6EEE112A-F3BB-405C-94B7-03998B8EECC0"
	Friend Const INSTransformGUID As String = "1A0B3428-CAB5-42ED-B407-A42535AFC125"

	''' <summary>
	''' INSTimeZoneMgrGUID and INSTimeZoneGUID form another manager and item pair, each with its own
	''' unrelated value.
	''' </summary>
	Friend Const INSTimeZoneMgrGUID As String = "54E1E662-7CAD-445D-BD15-DD621BABFC7F"
	Friend Const INSTimeZoneGUID As String = "7920FADC-BC62-4866-B170-ABB07CD69CEE"

	Friend Const INSChartGUID As String = "8925A471-B382-422F-9F2A-0F29FE441492"
	Friend Const INSChartMenuEventsGUID As String = "492DDB1E-BE55-4767-B81F-753F946F193B"
	''' <summary>
	''' This entry sits among the interface identifiers even though its name begins with "enu". It
	''' also lacks the "_GUID" suffix that the enumeration entries further down carry, so it must be
	''' referenced with this exact spelling.
	''' </summary>
	Friend Const enuChartRightClickGUID As String = "687C99F6-E0FA-436E-AFD4-504BBD1E2A0E"

	''' <summary>
	''' From here the interface names switch to an "_GUID" suffix. IAccount_GUID and a hypothetical
	''' IAccountGUID would be two different names, so the suffix has to be written as declared.
	''' </summary>
	Friend Const IAccount_GUID As String = "5B84F925-E02C-4E5E-A5E6-564C387FCD7F"
	Friend Const IAccountCollection_GUID As String = "56D61D37-6140-4FAB-AF1B-2A038FC4AE56"
	Friend Const IAccountEventsNotify_GUID As String = "BFE9EE68-BDA9-45ED-B30E-0865866848FD"

	Friend Const IAlert_GUID As String = "F50CEEBA-E331-433A-82DF-1328803C998C"
	Friend Const IAlertManager_GUID As String = "19D3F3D1-966B-49EB-97C0-CB573367CCE4"
	Friend Const IAlertNotify_GUID As String = "0B019475-60BC-4132-B906-23F56B574F93"
	''' <summary>
	''' Three analyze-related names keep separate values: INSAnalyzeNotifyGUID (13334F63),
	''' IAnalyze_GUID (9F2D1411) and IOTAnalyzeNotify_GUID (FACB5086). Similar names give no hint of
	''' similar values.
	''' </summary>
	Friend Const IAnalyze_GUID As String = "9F2D1411-A91C-4A57-93A2-EEA6B1A661A1"
	Friend Const IAnalyzeManager_GUID As String = "7992A48A-D82A-416C-B4ED-1033A042E81C"

	Friend Const IBrokerClient_GUID As String = "1291034B-559F-4CDF-8355-A1C730B6DD4E"
	Friend Const IBrokerClientCollection_GUID As String = "7C04FED5-6F36-432B-8C1A-44DF39D46B3F"
	Friend Const IBrokerEventsNotify_GUID As String = "A8B965AE-38EA-448E-B806-148F4A8E49CC"
	Friend Const IBrokerManager_GUID As String = "9E011ECC-0737-4C94-9998-F0B1DA0660C5"
	Friend Const IDataManager_GUID As String = "D4011A09-829B-4744-A6A1-0B54FE3A785E"
	Friend Const IGameControl_GUID As String = "5343DC14-DF79-4D5C-8F29-F51EA7789C03"
	Friend Const ILabControl_GUID As String = "6001FA7D-D77B-4821-B09C-8795BC74EA7E"
	''' <summary>
	''' IMoneyZoneModuleBase_GUID (84E35CA3), ISeasonalityModuleBase_GUID (06C80C0B) and
	''' IPairTraderModuleBase_GUID (5C746884) share the ModuleBase ending but nothing in their
	''' values.
	''' </summary>
	Friend Const IMoneyZoneModuleBase_GUID As String = "84E35CA3-0546-4805-ADE3-9E254BAA71F9"
	Friend Const INSCollection_GUID As String = "F0D40598-75B4-4529-926B-4CF07F04D19B"
	Friend Const INSGenericCallback_GUID As String = "26ACBAE6-46AC-4E63-A4C3-F11E37FD21CC"
	Friend Const IOrder_GUID As String = "19B0029B-222C-4101-B090-78D695C7E508"
	Friend Const IOrderSupport_GUID As String = "F71C86D7-6A6C-4A91-9FA9-0BCDFEA1A925"
	Friend Const IOrderCollection_GUID As String = "12E9AA49-E6A1-4C59-B215-13B2A94D9C37"
	Friend Const IOrderEventsNotify_GUID As String = "B47AC6AA-5B93-4577-93B8-894CDC34EAF8"
	Friend Const IOrderHistoryList_GUID As String = "7DEB4558-5272-4EE6-8F29-E687BD836615"

	Friend Const IOrderNotification_GUID As String = "B4C93539-4B53-4701-A8BA-8A96F0734E65"
	Friend Const IOrderNotificationCollection_GUID As String = "018DAFC3-97E8-4EFE-9206-5CC29D33090D"
	Friend Const IOrderNotificationEventsNotify_GUID As String = "5998638E-4C3A-41C8-8109-73A41E493A4A"
	''' <summary>
	''' IOTAnalyzeNotify_GUID uses the underscore suffix, while INSAnalyzeNotifyGUID near the top
	''' does not. Searching for one spelling of the suffix will miss the other style.
	''' </summary>
	Friend Const IOTAnalyzeNotify_GUID As String = "FACB5086-C3A0-4D96-98FA-AD7B1ECF043F"
	Friend Const IOTGraphNotify_GUID As String = "A302DF5F-0D5F-4AF3-919C-014CF760AE8E"
	Friend Const IOTSignalWatch_GUID As String = "50CCCEA7-A1B7-40DC-90F9-0F381FCE1B39"
	Friend Const IOTUIDataServer_GUID As String = "4AD6DEB2-A403-4908-A598-4875B0466D08"
	Friend Const IOTUtility_GUID As String = "1114A53B-8F0F-4216-9661-77E65BD59C01"
	Friend Const IPosition_GUID As String = "5E162188-35C6-43F9-88A1-F006CA14577F"
	Friend Const IPositionCollection_GUID As String = "B57D0DFB-D8AF-43E8-AC05-7BE8602B35B6"
	Friend Const IPositionEventsNotify_GUID As String = "8C54E5A5-CCCD-4D89-B5E4-CC4C734E805E"
	''' <summary>
	''' IPositionHistoryList_GUID (10FAED27) and IOptionsManager_GUID (10F3B97A) share the leading
	''' "10F". Matching on a prefix of the text would confuse them, so a lookup has to compare the
	''' whole 36 characters or the parsed Guid.
	''' </summary>
	Friend Const IPositionHistoryList_GUID As String = "10FAED27-DDBA-41CE-9BD7-D2C865EA666F"
	Friend Const IQuoteEventsNotify_GUID As String = "9D316037-2728-4122-A3A0-3032464F7B4E"
	Friend Const ITradePlanEventsNotify_GUID As String = "1FF21123-371F-46CC-A6CB-9EE79125965F"
	Friend Const IQuoteManager_GUID As String = "CEE442AB-110F-4F79-8799-21E9615D2E1D"
	Friend Const IRoute_GUID As String = "D3E8472D-85AD-4D72-823D-0D832C8C7470"
	Friend Const IRouteCollection_GUID As String = "20E088EB-DD4C-4950-BFEA-007C780D6E9F"
	''' <summary>
	''' IFulcrum_GUID, IFulcrumManager_GUID and IFulcrumNotify_GUID are three interface identities.
	''' The enuFulcrum... and TypeTradePlanStateFulcrum entries further down are separate constants
	''' with values of their own.
	''' </summary>
	Friend Const IFulcrum_GUID As String = "7FCA6BE3-00F7-4233-AA21-E23BE11FF572"
	Friend Const IFulcrumManager_GUID As String = "67434D62-408B-4CAC-8BB7-A2858E75C4E4"
	Friend Const IFulcrumNotify_GUID As String = "EE54E254-95F4-4A86-864C-945EFBE3A5D1"
	Friend Const IRTManagerEvents_GUID As String = "9890F0F1-0A20-41D9-B686-84633962CD56"
	Friend Const ISeasonalityModuleBase_GUID As String = "06C80C0B-CF11-46C2-8272-21CF11D73870"
	Friend Const ITradeCondition_GUID As String = "2B6022BC-2A30-475A-9D77-16EF45461765"
	Friend Const ITradePlan_GUID As String = "EE6F758C-2C7E-4808-BDF6-7D42E719615B"
	Friend Const ITradePlanTemplate_GUID As String = "8536A8E7-BCCE-4223-8C52-AA43482E8721"
	Friend Const ITradePlanManager_GUID As String = "9EA974D9-0EA6-4F89-B748-708DCF2D90A5"
	''' <summary>
	''' This enumeration identifier sits inside the interface list. Its position under the
	''' "Interfaces" heading does not make it an interface identity.
	''' </summary>
	Friend Const enuInvestmentMethod_GUID As String = "BCA9D895-769C-4A5D-9DA2-4466DF2757DF"
	Friend Const ITradePlanOrder_GUID As String = "FF6C3E14-EBD7-4082-A6AA-9500AF59724A"
	Friend Const ITradePlanState_GUID As String = "DAD418F4-D069-4D47-AF40-DD1C7C1A3A10"
	Friend Const ITradeStep_GUID As String = "07CA8DD5-9E5D-4F3C-9311-01E1A9F053F9"
	Friend Const INSBrokerage_GUID As String = "F575F419-49BE-47C2-9A93-866430D9A301"
	Friend Const IWindowInfo_GUID As String = "88281701-FCF9-48D0-869C-E89659534539"
	Friend Const IProfitData_GUID As String = "10CD0883-424F-497E-869C-887E0990431E"
	Friend Const ICommandProcessor_GUID As String = "BF680AC6-A218-483A-988A-4E4CF0B0CF0C"
	Friend Const IOTListBoxOwnerDrawn_GUID As String = "DDD9FFBB-EFD7-4C1C-AD20-EED71AE18FFE"
	''' <summary>
	''' INSINIGUID keeps the no-underscore suffix while its neighbours use "_GUID". The name has to
	''' be written as declared.
	''' </summary>
	Friend Const INSINIGUID As String = "DDC1406D-F6CF-4CCB-9B51-D49EA7CBCFD5"
	Friend Const IVTUserInterface_GUID As String = "438E631B-5CBC-439D-BB75-618E341E6856"
	Friend Const IWorld_GUID As String = "9669EA2D-BCD9-4BA3-9F24-A7623894314F"
	Friend Const IOmniScans_GUID As String = "33398C20-B903-4219-8572-CCE23ECBA57F"
	Friend Const IDataServer_GUID As String = "30235493-5C8C-45DA-A638-4BD6004309CD"
	''' <summary>
	''' IVTMDIMainUI_GUID, IVTMDIMainUIPopup_GUID and IVTMDIMain_GUID (7A64AE0C, 16E127BD, 8A970C22)
	''' are three separate identities despite the nested naming.
	''' </summary>
	Friend Const IVTMDIMainUI_GUID As String = "7A64AE0C-6604-4E44-AA01-63F307556294"
	Friend Const IVTMDIMainUIPopup_GUID As String = "16E127BD-B23B-469F-AC02-92BD39266163"
	Friend Const IVTMDIMain_GUID As String = "8A970C22-F7DA-483D-8BA5-D7301EA50417"
	Friend Const IVTEXE_GUID As String = "67C9DBFA-0415-4347-B42E-017B233F59C2"
	Friend Const IVTLaunch_GUID As String = "DE193895-30DF-4F5D-893E-21220ED6FAED"
	Friend Const IVTWalkForward_GUID As String = "86C07D78-FD9F-437B-AC3C-643A9BF4B548"
	Friend Const IOptionContract_GUID As String = "15CF3725-5D53-4299-A0B7-F4C77997FD7C"
	Friend Const IOptionable_GUID As String = "2904FD31-B862-4CDB-A4B3-B95210C4C2DE"
	Friend Const IOptionsManager_GUID As String = "10F3B97A-B90C-41CC-9D27-AA17CB4E2906"
	''' <summary>
	''' IPositionHistCollection_GUID (56D2DB6B) shares its first three digits "56D" with
	''' IAccountCollection_GUID (56D61D37). The values only separate at the fourth character, so
	''' they must be compared in full.
	''' </summary>
	Friend Const IPositionHistCollection_GUID As String = "56D2DB6B-1992-4C87-AB03-C34AA85ACBDF"
	Friend Const IPositionManager_GUID As String = "CA576A7A-FB68-4748-9424-8A852F8839A9"
	Friend Const IOptionFinderSettings_GUID As String = "7C37122B-842E-45C0-BCEC-6ED513C467A9"
	Friend Const IOptionSearchSettings_GUID As String = "CFB6FDB2-84FD-4F4D-BC08-55D5F5EA0BC6"
	Friend Const IOptionSearchEquivalency_GUID As String = "04FDFADE-ED8F-4CC8-B194-BDAA925E4EBD"
	Friend Const IOptionSearchDistance_GUID As String = "F3B2D062-1CE9-4E63-9296-BCDD5A68BCD4"
	Friend Const IOmniDataDownload_GUID As String = "3F1370E3-7264-4339-B729-B8799328D509"
	Friend Const IOmniDataBatchDownload_GUID As String = "B94DD84A-8C1C-42B9-AC9B-7700978A8F78"
	Friend Const IEasySetup_GUID As String = "F490E0BD-8657-4FF4-AA4D-CB4C7CEB2DAF"
	Friend Const IEasySetupColumn_GUID As String = "C706E232-0136-4BBA-8EE0-704A61CF784B"
	Friend Const IEasySetupManager_GUID As String = "E7D6FEEA-4048-4E66-BBE9-36F1A4564034"
	''' <summary>
	''' IPeriod_GUID is a separate constant from enuPeriodicity_GUID in the enumeration block. The
	''' shared root says nothing about the values.
	''' </summary>
	Friend Const IPeriod_GUID As String = "DE89B8FE-0EB3-4192-8A49-EB92E8D5F0E7"
	''' <summary>
	''' A new entry gets a freshly generated GUID. Copying a neighbouring value and editing a few
	''' digits by hand risks producing a duplicate of some other entry in the module.
	''' </summary>
	Friend Const ISDKAuthorize_GUID As String = "C1C29536-3D99-477B-AFAA-585B6ECC7BEA"
	'Objects (Classes)
	Friend Const CSFDataClassID As String = "950C479F-174D-4937-B5DE-D0F43F6D31FD"
	''' <summary>
	''' The class and interface identifiers for this type are a distinct pair, kept apart from the
	''' interface identifiers above.
	''' </summary>
	Friend Const CSFDataInterfaceID As String = "1CCCA624-F3E2-4714-BA2C-84514F809C0F"

	'Enumerations
	Friend Const enuAccountValues_GUID As String = "ADAA5A31-C321-4250-8D19-B4EF7F8300D0"
	''' <summary>
	''' Enumerations get identifiers of their own, drawn from the same pool, so none may repeat a
	''' value used for an interface, class or structure elsewhere in this module.
	''' </summary>
	Friend Const enuBarPos_GUID As String = "D48876FB-8772-4051-A62F-85F58C1F0100"
	''' <summary>
	''' enuBrokerService_GUID and enuService_GUID are distinct names with distinct values (F1AF1C7A,
	''' 070E4942). One is not a prefix form of the other.
	''' </summary>
	Friend Const enuBrokerService_GUID As String = "F1AF1C7A-0578-40D8-8F26-7634E0930B40"
	Friend Const enuBasketType_GUID As String = "50E254EB-C010-44AB-A64B-CA94FA1778C4"
	Friend Const enuBoxStyle_GUID As String = "B5B9487D-0236-46A5-8843-5C8D601A06BC"
	Friend Const enuCalculationMethod_GUID As String = "FD5696CF-44FB-48BA-AD10-334BA899033C"
	Friend Const enuBrokerHistory_GUID As String = "D562B216-A15A-4C40-903B-9A83D3005CD4"
	Friend Const enuCalculationType_GUID As String = "ACB01FD1-CEC0-4F4A-9BD1-8F8279D6FA02"
	Friend Const enuChartColorScheme_GUID As String = "D59DB9FE-1BF1-4718-A879-38227A800D1C"
	Friend Const enuChartField_GUID As String = "BE92379B-B695-4357-A642-293CCA218B7E"
	''' <summary>
	''' enuDataChangedType_GUID (B57E8E5E) and enuAnalysisChangedType_GUID (BD1F9C27) share the
	''' "ChangedType" ending but are unrelated values.
	''' </summary>
	Friend Const enuDataChangedType_GUID As String = "B57E8E5E-F8FA-43C1-8930-F699E60E0137"
	Friend Const enuDPCalculationType_GUID As String = "99869EC3-327C-47D7-BDED-D14CCAECCE4E"
	Friend Const enuErrorCode_GUID As String = "E73B69DF-BC80-4E7A-AC17-DD06155C1979"
	Friend Const enuFieldType_GUID As String = "02845149-A8AC-4E87-8279-D3E42BCBD52E"
	Friend Const enuGraphProp_GUID As String = "563D5B13-5EFA-4FF0-856D-89114C634715"
	Friend Const enuGraphType_GUID As String = "D996FCF5-35EB-4E9C-9332-BCFBF87C8B83"
	Friend Const enuAITrain_GUID As String = "AD83BD69-0D3E-468F-AD8D-FF26F13CC75F"
	Friend Const enuChartType_GUID As String = "821AB140-350A-4E8D-8268-659DD623F5B6"
	Friend Const enuDirection_GUID As String = "346518A0-40BF-4924-BA33-17FF7D08B752"
	Friend Const enuDPConfirmation_GUID As String = "ACDA4FDB-E3C1-4A00-8515-11D80A37A358"
	Friend Const enuField_GUID As String = "B7083814-0494-4011-A8E2-D80C295F94AA"
	Friend Const enuFillStyle_GUID As String = "3E6D0A2C-D5FB-4EBA-8994-2657E5B97F3A"
	Friend Const enuKeyMasks_GUID As String = "AFA7FE85-C85A-4D5C-A2BA-106178AFF78B"
	Friend Const enuLineStyle_GUID As String = "9D7E0762-1A9F-4785-B28D-99EA0C706A31"
	Friend Const enuIndicatorType_GUID As String = "6FBE38AE-D018-4646-8D9B-E2E150B8DF2F"
	Friend Const enuLineFlags_GUID As String = "F5F3D108-344C-4EAB-829B-8A8B48D4683E"
	''' <summary>
	''' Some enumeration names begin "enum" and others "enu". They are simply different names, so
	''' enumAcceptableSignals_GUID must be written with the "m".
	''' </summary>
	Friend Const enumAcceptableSignals_GUID As String = "B415FA7D-5A7A-4354-BE95-91029365B009"
	''' <summary>
	''' The value begins with a zero (0DEC6137). Every group keeps its leading zeros, because
	''' dropping one leaves a group too short and the text no longer parses.
	''' </summary>
	Friend Const enumCalculationArrayType_GUID As String = "0DEC6137-8D23-4D1C-8775-F9F85B5FC6B8"
	Friend Const enumNotifyPriority_GUID As String = "DE00F8B9-0772-465A-A4D3-DFD8A1626A9E"
	Friend Const enumRunType_GUID As String = "60355DCF-483B-47B6-A4AB-153277993A0F"
	Friend Const enuMode_GUID As String = "4618B83E-102D-4DD0-91EE-F555CE3DD853"
	Friend Const enuMouseButtons_GUID As String = "1C3F55FD-4AE9-45D2-8085-61B7D4DBCCA0"
	Friend Const enumShutdownMethod_GUID As String = "8B638795-1CA1-40FF-87EF-7C4BB9E804FA"
	Friend Const enuNeuralNetworkPass_GUID As String = "8104DB49-6CA9-4ABD-858C-A99A271C249D"
	Friend Const enuAnalyzedStrategies_GUID As String = "8BA7A4D7-2357-4592-B2B7-9CA2C9DF9653"
	Friend Const enuOrderModification_GUID As String = "A0668CE9-EEFE-4087-B665-8F672F938453"
	Friend Const enuOrderTransactions_GUID As String = "54A8C749-3F72-4506-864D-06205AF3F1D2"
	''' <summary>
	''' enuMousePointers_GUID and enuMouseButtons_GUID (02CBE9CC, 1C3F55FD) sit in the enumeration
	''' block. They have no relation to the INSMouse... interface identifiers near the top.
	''' </summary>
	Friend Const enuMousePointers_GUID As String = "02CBE9CC-2713-43A0-AD79-9DAEBB0C48FB"
	Friend Const enumVBAScriptType_GUID As String = "5BDF702C-4CA0-4DCD-834D-BA27B7121456"
	Friend Const enuNSTimeZone_GUID As String = "5F9E5B7F-9BD8-4A7B-BF45-29E8B1054516"
	Friend Const enuParamType_GUID As String = "AA59B304-1B39-4470-864F-C26387A67D92"
	Friend Const enuPatternPower_GUID As String = "C1C348AE-A82D-443F-9E90-A2D2075532D4"
	Friend Const enuPCDChartZone_GUID As String = "33C34FC6-BE5C-49A0-A14B-CDF51C96B59A"
	Friend Const enuPeriodicity_GUID As String = "8CC2B145-A74A-42DD-A6F2-248E207B7B6E"
	Friend Const enuPlotScale_GUID As String = "2274DDD9-EDCB-4C5A-8F45-B6492ED32A7C"
	Friend Const enuPriceScalePosition_GUID As String = "04C0C4BE-0991-41AA-8EDF-0C27F8B7EEB0"
	Friend Const enuPriority_GUID As String = "65D39A87-9505-49E9-BB7F-E5723CE200B9"
	Friend Const enuReportTypes_GUID As String = "D0F81A53-6616-4276-A0E6-9F69040465E1"
	Friend Const enuPlaceOrderResult_GUID As String = "688F24C9-5A98-4DD3-A507-2DDE4F3B6A18"
	Friend Const enuPCDDrawMode_GUID As String = "0863B9CA-81D9-4EA9-B9B8-273018AF9DA7"
	Friend Const enuPlotType_GUID As String = "95C2F0AF-657B-493C-A81D-DA9D2C5363AB"
	Friend Const enuRecalcChart_GUID As String = "FB3A88D0-8B27-43E9-B979-96F9B476FDAF"
	Friend Const enuRTStatistic_GUID As String = "07C5B08D-41B7-4519-9CD3-20BF1EA1A4E8"
	''' <summary>
	''' enuService_GUID keeps its own value even though enuBrokerService_GUID above contains the
	''' same word.
	''' </summary>
	Friend Const enuService_GUID As String = "070E4942-AB1E-4DCC-B3BC-A20D25C4D990"
	Friend Const enuSignalSign_GUID As String = "18E0DBEB-5F94-40C7-B569-1BE9F33BF243"
	Friend Const enuSymbolClass_GUID As String = "3BD46D47-44AF-43A3-9934-D7569493F305"
	Friend Const enuSystemClass_GUID As String = "F86A4C69-7EFA-4B78-8F18-57A0AD58F6B2"
	Friend Const enuTargetMode_GUID As String = "1A820C3B-14AD-4405-84D1-E108E69EE997"
	Friend Const enuTargetMethod_GUID As String = "CF596B47-13A4-4AB1-BDB3-51279C21B45F"
	''' <summary>
	''' enuFLColumnClass_GUID (1F43FF81) and enuFLGrid_GUID (35A5B264) share the FL prefix. They
	''' appear in different sections, which has no effect on either value.
	''' </summary>
	Friend Const enuFLColumnClass_GUID As String = "1F43FF81-4284-4A8E-9133-4C019DE15631"
	Friend Const enuTradingSession_GUID As String = "920F1EB2-3383-4C1A-8301-6852532D7421"
	Friend Const enuTerm_GUID As String = "59713B68-4680-460E-A43F-AA68636A312A"
	Friend Const enuSystemSignalsMethod_GUID As String = "602109D4-A6B9-42F5-8962-F3B198ABDDB1"
	Friend Const enuTextAlign_GUID As String = "7F69493C-308D-4DB5-A1AD-6439026AA497"
	Friend Const enuTrackType_GUID As String = "B6748EF3-8E14-4196-AFD0-8FE458755388"
	Friend Const enuVotingStrategy_GUID As String = "D7474BFD-0094-4BB9-BF4D-8DC90B2521B4"
	Friend Const enuZOrder_GUID As String = "2A1394D8-9824-442C-9D37-244063253DB6"
	Friend Const enuOrderTimeFrame_GUID As String = "D179EA50-0FDB-411E-BFB5-AC195C2EDD96"
	Friend Const enuPatternDirection_GUID As String = "85AC402D-E4E1-48FB-B48C-122D43CD7CAB"
	Friend Const enuPatternType_GUID As String = "5E59336B-A901-4E95-9088-8491819A32AD"
	Friend Const enuPCDPalette_GUID As String = "ADE1336A-B61A-4961-A624-B719689C03A3"
	Friend Const enuPCDGraphMode_GUID As String = "F09151BC-D7B1-4F41-A81C-E3FD6EB19973"
	''' <summary>
	''' enuPriceUnit_GUID and enuMoneyZoneUnit_GUID are separate enumeration identities. So is
	''' enuPrice_GUID further down (AF3F85FD against C8B90A2C here).
	''' </summary>
	Friend Const enuPriceUnit_GUID As String = "C8B90A2C-D303-415C-92D0-10BC0CCD1BB2"
	Friend Const enuMoneyZoneUnit_GUID As String = "E7828854-FFF1-4DBC-9CD7-CC37AE7180F9"
	Friend Const enuMoneyZoneHistorical_GUID As String = "C4F23F4D-ADBC-4346-988B-844FEC88797E"
	Friend Const enuRTStartup_GUID As String = "AB55357C-8264-47CF-9A2F-987A9562331A"
	Friend Const enuSignals_GUID As String = "10FFA2B4-071A-4A4A-928E-6735BF90DA88"
	Friend Const enuSymbolType_GUID As String = "14677085-5444-4430-915E-61D0874D94AB"
	Friend Const enuSystemPlotType_GUID As String = "769F3030-6A0D-4349-9B8E-77C1323C443E"
	Friend Const enuTextFormat_GUID As String = "CAC4041E-EFC1-4CA9-98BF-6239EBA7BC9B"
	Friend Const enuVBACompileProject_GUID As String = "781EDF07-81A8-4423-9A02-70A556B9BB1F"
	''' <summary>
	''' ScrollDirection_GUID has no "enu" prefix but sits in the enumeration block. The block
	''' headings are comments only, so its kind cannot be read from its place in the file.
	''' </summary>
	Friend Const ScrollDirection_GUID As String = "20270D22-3A74-47EE-976D-845E67860753"
	Friend Const enuRTStatusCode_GUID As String = "CE579D63-230F-4132-BF60-B4539626A882"
	Friend Const enuStops_GUID As String = "D3DC732E-4D60-45E9-84A1-8D0710F95220"
	Friend Const enuSystemPalette_GUID As String = "FDB735F6-0C27-4CBF-934B-BB8CFF351775"
	Friend Const enuTestPeriodType_GUID As String = "6079E2DD-823E-4C3B-92A0-15E9A0D07A99"
	Friend Const enuUnitType_GUID As String = "8527B2E5-1AA3-418D-A573-A71D4BE97477"
	''' <summary>
	''' GivenProperty_GUID likewise lacks the "enu" prefix, and the value is the only thing that
	''' identifies it.
	''' </summary>
	Friend Const GivenProperty_GUID As String = "6ABC723D-5591-4DF9-ADE2-B05FA001B56B"
	Friend Const enuGlobalCurrencyIndicator_GUID As String = "AFF5A6AB-D05F-4A20-B50E-8D953BD2AF08"
	Friend Const enuSimulationPeriod_GUID As String = "CB7DC0BC-3991-4187-AAEF-C8FFA981AC9A"
	Friend Const enuSymbolSource_GUID As String = "B490B04D-8083-4F62-9514-36FCAA527C91"
	Friend Const enuAllocationMode_GUID As String = "62860FB2-46A7-4DA1-9778-9A6F6C2FDB97"
	Friend Const enuPositionUnit_GUID As String = "B031D962-5C2C-40BA-B1E0-98A1D8188492"
	Friend Const enuCommandId_GUID As String = "E58E4B2E-6FB8-4566-B8D5-B67824530E49"
	Friend Const enuProfileMode_GUID As String = "88EC5785-2CD4-4F65-81D3-34AD1858FD7A"
	Friend Const enuProfileType_GUID As String = "E1A02164-98C9-406B-B56C-3239F5B38176"
	Friend Const enuEntryCalcOptions_GUID As String = "F6BF85CA-E0C9-473A-B4D2-320E71002B17"
	Friend Const enuOwnerDrawn_GUID As String = "BA90FDE1-BC02-48A1-B242-0CCB2149F391"
	Friend Const enuDrawCommand_GUID As String = "04D60263-89ED-46D4-B58B-DEB1708FEE0F"
	Friend Const enuScanList_GUID As String = "A71DF584-17A2-4182-817C-0B7FD6C8189B"
	''' <summary>
	''' The first group here is 001E105F. Written without its zeros as "1E105F", it would have only
	''' 6 digits, making the text 34 characters long, and it would no longer parse as a Guid.
	''' </summary>
	Friend Const enuSymbolCommand_GUID As String = "001E105F-43A6-4ABD-ACDE-5FA453183E52"
	Friend Const enuSymbolTestPriority_GUID As String = "FB10E0E6-50DE-4FAE-8356-8E14090CB65C"
	Friend Const enuProcessRequire_GUID As String = "FC8C5C81-BDD9-4A76-AF49-57F4B8E5913A"
	Friend Const enuOptionTargetType_GUID As String = "B211A52F-F7C7-424C-976D-08D2C64F26F5"
	Friend Const enuOptionFinderDirection_GUID As String = "7A9D1723-1024-40A8-89AA-755836C725A0"
	Friend Const enuOptionLabelJustify_GUID As String = "40B700E2-B085-436A-B5F8-5F522E0FDB78"
	Friend Const enuOptionSearchObjective_GUID As String = "33BCD79E-691F-4451-AB0E-0542F6D3F19B"
	''' <summary>
	''' enuLegOperator_GUID begins with 0ADBC39F. That zero is part of the fixed 8-digit first
	''' group.
	''' </summary>
	Friend Const enuLegOperator_GUID As String = "0ADBC39F-12D2-44AE-83E4-57D01FB16095"
	Friend Const enuReleaseType_GUID As String = "32D0D79C-A99C-4807-97CB-1C4BB71F033A"
	Friend Const enuLockType_GUID As String = "5C71770B-E646-44C3-B941-A351DBA423BD"
	Friend Const enuPortSimCompareField_GUID As String = "5252000A-AC7A-4609-8CC1-D14FD9196249"
	''' <summary>
	''' The enumeration above and this structure share a name root but are separate types, so each
	''' keeps its own distinct identifier.
	''' </summary>
	Friend Const typePortSimCompareField_GUID As String = "17402D50-9414-41EE-A492-BE175DCF4A56"


	''' <summary>
	''' This second run of enumeration identifiers continues the block above. The blank lines
	''' between the runs carry no meaning.
	''' </summary>
	Friend Const enuAccountType_GUID As String = "1784DBA9-561A-42A6-AE2D-3B72548CE613"
	Friend Const enuAlertStatus_GUID As String = "8266A744-2EA3-4602-B83F-9B93EABBA8D9"
	Friend Const enuAlertType_GUID As String = "583F6B49-C508-4E3F-8897-2CFE943AE148"
	Friend Const enuAnalysisChangedType_GUID As String = "BD1F9C27-8B1B-48A2-A555-C59B4623C456"
	Friend Const enuCheckState_GUID As String = "A3947507-8431-424A-BB4A-CBDF019365A5"
	Friend Const enuCommissionReference_GUID As String = "9A1F3AEC-92F7-4F47-B78A-564EEF766A16"
	Friend Const enuBadTicksFilter_GUID As String = "71F9B3B2-C473-4AD5-AD98-0D0EDB23ADCE"
	Friend Const enuTemplateTarget_GUID As String = "6EC1A87F-7241-4D3D-BB71-B3A1283C5043"
	Friend Const enuOptionsClass_GUID As String = "A39012F2-27C3-4280-945E-F7A2F32A4276"
	Friend Const enuConditionType_GUID As String = "E887CC16-952D-420C-9856-513C05A18349"
	Friend Const enuEntryType_GUID As String = "BDAA876D-4857-4D2C-8B32-107FB70D34F8"
	Friend Const enuMarketSide_GUID As String = "45C02556-63E0-4101-BF92-19055B849B22"
	''' <summary>
	''' Four enuFulcrum... enumeration identifiers follow (A01AA9E2, 3FD5862E, 29BB508F, 5836A220).
	''' Each differs from IFulcrum_GUID and from enuFulcrumProp_GUID further down.
	''' </summary>
	Friend Const enuFulcrumArmedRule_GUID As String = "A01AA9E2-A691-4136-AD0C-BF6C609D7C59"
	Friend Const enuFulcrumTradeRule_GUID As String = "3FD5862E-01B6-42B8-A927-D61F0F51BF4D"
	Friend Const enuFulcrumTradeCondition_GUID As String = "29BB508F-C0BD-4D4D-B8F3-7738E67397CE"
	Friend Const enuFulcrumState_GUID As String = "5836A220-778C-45D7-916B-447D6600C187"
	Friend Const enuPositionType_GUID As String = "DA1AC552-94C1-4CBE-8954-04453C9B3464"
	''' <summary>
	''' The enuOrder... enumeration identifiers here are separate from the IOrder... interface
	''' identifiers. enuOrderClass_GUID (01CD2ABD) is not IOrder_GUID (19B0029B).
	''' </summary>
	Friend Const enuOrderClass_GUID As String = "01CD2ABD-CC96-4177-A9BB-BB48111CD4F7"
	Friend Const enuOrderAction_GUID As String = "4F0C1197-9ADC-4A87-8723-34D9894FE731"
	Friend Const enuOrderEvent_GUID As String = "54346AEA-EF10-4D88-B41D-0426F6C89346"
	Friend Const enuOrderType_GUID As String = "3C400123-F7AC-4462-9B7B-8F5F626C3FB7"
	Friend Const enuOffsetDirection_GUID As String = "E7B8FE86-6752-4716-BE66-9692604F19AF"
	Friend Const enuOffsetUnit_GUID As String = "36FBA6AB-289F-4281-A3DA-CA896222B250"
	Friend Const enuTradeType_GUID As String = "C9BB9524-DA4B-4C81-AC65-3BCC687686BB"
	''' <summary>
	''' enuSDKCollectionType_GUID and ISDKAuthorize_GUID share the SDK root but are unrelated
	''' values.
	''' </summary>
	Friend Const enuSDKCollectionType_GUID As String = "4D46986B-54C8-46D8-93D9-7BC8BB3AE86C"
	Friend Const enuTaxType_GUID As String = "3B276ACD-2897-436D-952F-6DA2592B4BC5"
	Friend Const enuTimeInForce_GUID As String = "7637A778-6801-4B24-87C6-0FD1102464EA"
	Friend Const enuTransactionType_GUID As String = "A91E8C23-D0D4-4180-BBFF-AB280D771410"
	''' <summary>
	''' enuTSType_GUID (AF280740) and TypeTSQuote_GUID (A0C6261C) are an enumeration identity and a
	''' structure identity with separate values.
	''' </summary>
	Friend Const enuTSType_GUID As String = "AF280740-01B3-4192-A533-6F751FC3FAE2"
	Friend Const enuValidationError_GUID As String = "FF8D56AB-D847-4F06-98BA-E1121FC35EDD"
	Friend Const enuVirtualType_GUID As String = "79A02F34-501A-4902-AACC-1E129180AD0F"
	Friend Const enuVolumeType_GUID As String = "9E09AA0C-2B24-4A58-81BA-B3D645393C62"

	'TradingStructs
	Friend Const TypeAccountTransaction_GUID As String = "DEFC3A38-C8B0-44DD-9F94-102C2B9579C3"
	''' <summary>
	''' Each structure entry identifies one structure type. A value in this section must not collide
	''' with any enumeration or interface value defined earlier in the module.
	''' </summary>
	Friend Const TypeAccountCommission_GUID As String = "4A9DE1CE-EDF1-4942-A458-0EC53E923979"
	''' <summary>
	''' Four quote structures keep separate identities: TypeLevel2Quote_GUID (2D77F766),
	''' TypeQuote_GUID (68292AA5), TypeTSQuote_GUID (A0C6261C) and TypeQuoteInfo_GUID (BC44481A).
	''' </summary>
	Friend Const TypeLevel2Quote_GUID As String = "2D77F766-3F88-441A-8B80-E3BDBDB9D675"
	Friend Const TypeOrderDetails_GUID As String = "79CC9F74-321B-4579-8C06-A6DECF3DA8F7"
	Friend Const TypePositionTransaction_GUID As String = "59928E7D-D0C4-468C-B01D-2912C28D0BE1"
	Friend Const TypeQuote_GUID As String = "68292AA5-5799-4CFB-B53C-FDA913409ADA"
	''' <summary>
	''' TypeTradePlanState_GUID (3691F0A1) is the structure identity. ITradePlanState_GUID
	''' (DAD418F4) is the interface identity, so asking for one will not find the other.
	''' </summary>
	Friend Const TypeTradePlanState_GUID As String = "3691F0A1-67AE-4727-86C9-B674DD3A61B0"
	Friend Const TypeStopInfo_GUID As String = "8ED5C790-6457-49BC-BD3C-53619340DBD8"
	Friend Const TypeTSQuote_GUID As String = "A0C6261C-F4A0-4D58-99B6-6DF81DA68C67"

	''NEUROSHELL
	Friend Const TSTATS_GUID As String = "D0F03DB0-283E-4E9D-A0D9-0F583334E12F"
	''' <summary>
	''' Structure names here start with "Type", "t" or "T". The prefix is only part of the name, and
	''' each constant is referenced by its full declared spelling.
	''' </summary>
	Friend Const tTrendLine_GUID As String = "0C8957B0-55ED-4D40-B188-E9A84D8C1350"
	Friend Const TypeOrderRec_GUID As String = "E7F2F55A-D2F0-4404-B0A6-48BAC18BCB70"
	Friend Const TypePatternData_GUID As String = "555ED22E-C57D-4344-B876-C44AFBEF8200"
	Friend Const TypePlotTemplate_GUID As String = "D8B97D60-B526-4388-B724-2E146933E77B"
	''' <summary>
	''' TypeSymbolInfo_GUID (EA425E44) and tSymbol_GUID (57928EF5) are two separate structure
	''' identities, not two spellings of one.
	''' </summary>
	Friend Const TypeSymbolInfo_GUID As String = "EA425E44-1835-4A99-80B0-59B719566B62"
	Friend Const TypeResult_GUID As String = "E8A11D90-DCB7-4041-B9CC-D2F1D8A70B9F"
	Friend Const TypePatternResult_GUID As String = "1E9B52D4-9CC2-4410-88CF-8A5A79F6B5AB"
	Friend Const TypeAnalyzeSettings_GUID As String = "76142316-2D38-43AB-AD11-AC82A5DE8E51"
	Friend Const tSymbol_GUID As String = "57928EF5-E154-4260-A786-6EB848536562"
	''' <summary>
	''' TypeSysStats_GUID and TSTATS_GUID above are distinct names with distinct values (A35A8C9D,
	''' D0F03DB0).
	''' </summary>
	Friend Const TypeSysStats_GUID As String = "A35A8C9D-24BE-4698-AB29-6245D1213A5E"
	Friend Const TypeTradeCommissions_GUID As String = "E2087902-6B65-4318-B764-B5B2B45B6F75"
	Friend Const TypeProfitBaseFields_GUID As String = "593CF88A-9FC1-436A-9DEC-B387D21E3999"
	Friend Const TypePlaceOrderDetails_GUID As String = "10E6C9AC-BE01-43E3-B3A0-9E49B5E0DE3A"
	Friend Const TypeExitInfo_GUID As String = "A176AA10-161F-4667-B94C-1278A775CED8"
	Friend Const TypePositionInfo_GUID As String = "0C4EB70C-78A2-4668-BBF8-9E57F3145B35"
	Friend Const TypeThrottleTrade_GUID As String = "91E0ED76-DCC6-416C-9B28-525D6BADFE3B"
	Friend Const TypeSimulationParams_GUID As String = "DC14A1CA-61F5-4EDE-99FA-83FCC417D1AD"
	''' <summary>
	''' TypeStrategyFinderSettings_GUID (17742592) is separate from
	''' TypeHotStrategyFinderSettings_GUID (76B87741) under the Builder heading.
	''' </summary>
	Friend Const TypeStrategyFinderSettings_GUID As String = "17742592-CC81-4354-9573-66BD467A363C"
	Friend Const TypeStrategyRecord_GUID As String = "A2F9B33D-622A-4A41-82C3-361636DDF436"
	''' <summary>
	''' tScale_GUID (B160CD03) and TypeUserScale_GUID (B01B067D) both start with "B" but diverge at
	''' the second digit.
	''' </summary>
	Friend Const tScale_GUID As String = "B160CD03-8C41-4710-90DF-26C4FA19E4E7"
	Friend Const TypeUserScale_GUID As String = "B01B067D-9359-4464-B6DF-C92450FC0883"
	''' <summary>
	''' Enumeration entries sit among structure entries under this heading. Only the value decides
	''' identity, so where an entry appears in the file carries no meaning.
	''' </summary>
	Friend Const enuGroupVotingMethod_GUID As String = "E5EA32F7-C1F8-4134-B744-64FC381572D4"
	''' <summary>
	''' TypeGroupTraderSettings_GUID sits between enumeration entries. Its value, not its
	''' neighbours, decides what it identifies.
	''' </summary>
	Friend Const TypeGroupTraderSettings_GUID As String = "3F1EFA2A-EB7C-41A2-A5F1-37F99FD6C9FA"
	''' <summary>
	''' enuTrendlineLineProp_GUID (31E2ED46) and enuTrendlineProp_GUID (3849EB02) differ only by one
	''' word in the name, so misreading the name gives the wrong identity.
	''' </summary>
	Friend Const enuTrendlineLineProp_GUID As String = "31E2ED46-48E8-4F93-9020-29F516449E54"
	Friend Const enuTrendlineProp_GUID As String = "3849EB02-F2A3-4156-9EED-E08B6B807339"
	Friend Const enuFulcrumProp_GUID As String = "CC30D16B-383D-43CB-A830-F2CF795571DA"
	Friend Const TypePoint_GUID As String = "5B233407-CEE2-4A01-A76D-485D04667EDE"
	''' <summary>
	''' The underscore after "t" is part of this name, so it must be referenced as
	''' t_RTFieldChange_GUID.
	''' </summary>
	Friend Const t_RTFieldChange_GUID As String = "E3CAF4BD-C956-4490-B13F-32B120B6DA74"
	Friend Const TypeBarInfo_GUID As String = "2400CBB0-9A11-42C1-9A1F-56FF637384A6"
	Friend Const TypeQuoteInfo_GUID As String = "BC44481A-D195-4352-B624-197D5CA0A639"
	Friend Const enuChartSpeed_GUID As String = "A0A8155B-3093-411B-8B0D-3581E040B160"
	Friend Const enuTradeTypes_GUID As String = "27EA9876-7CAE-43DF-AD65-3023A85ADBBF"
	Friend Const enuListRunOptions_GUID As String = "8418DA2D-3812-440A-B009-96014E03FBDA"
	Friend Const enuStrategyExitType_GUID As String = "B864215A-C6B7-45C7-863E-BDDEDBDFC005"
	Friend Const enuStrategyOptimizationType_GUID As String = "DFE73549-4C2F-49DB-A143-F8C44CBEE929"
	'Builder
	Friend Const TypeHotStrategyFinderSettings_GUID As String = "76B87741-FF9C-4AFE-B452-21D9E648F7C4"
	''' <summary>
	''' TypeHotStrategyFinderStats_GUID, Results, Bin and RunResults follow the Settings entry on
	''' the line above. Each has an unrelated value (FB62CE04, 1B132BA1, 91C9D27C, 51851881).
	''' </summary>
	Friend Const TypeHotStrategyFinderStats_GUID As String = "FB62CE04-AF12-4564-9611-703D2B7EA8FB"
	Friend Const TypeHotStrategyFinderResults_GUID As String = "1B132BA1-CDD4-4BF4-92C4-D81D664E7067"
	Friend Const TypeHotStrategyFinderBin_GUID As String = "91C9D27C-ABA9-4F95-9C6C-C1726D72E999"
	Friend Const TypeHotStrategyFinderRunResults_GUID As String = "51851881-82A8-421D-AB99-B57B2C33C453"
	''' <summary>
	''' enuPivotPointType_GUID starts with a zero (0964F696), which must be kept for the first group
	''' to stay 8 digits.
	''' </summary>
	Friend Const enuPivotPointType_GUID As String = "0964F696-6978-4F31-9335-EDCE528F2A71"
	Friend Const TypeSortRecord_GUID As String = "067DF6B6-6043-4020-9B9E-65544BEC6864"
	''' <summary>
	''' enuSortType_GUID (0346AC85) is the enumeration partner of TypeSortRecord_GUID (067DF6B6).
	''' The two are separate values.
	''' </summary>
	Friend Const enuSortType_GUID As String = "0346AC85-5F9D-4955-BB3D-B899CE8104CE"
	''' <summary>
	''' COrderStrategy_GUID and COrderTradePlan_GUID each hold a single identifier. They do not
	''' follow the ClassId and InterfaceId pairing used at the top of the module.
	''' </summary>
	Friend Const COrderStrategy_GUID As String = "B55E6B95-7E8B-47FE-B787-FD6E953C6A4C"
	Friend Const COrderTradePlan_GUID As String = "50C9E505-DDBE-48B5-99D7-E61E06E4B9A7"
	''' <summary>
	''' The four CEquity... entries are independent single identifiers (A28A6DC0, 9C65423F,
	''' 491BF336, 4628325D).
	''' </summary>
	Friend Const CEquityParameters_GUID As String = "A28A6DC0-07F9-4487-B710-3BA835B63FB4"
	Friend Const CEquityOrder_GUID As String = "9C65423F-5DE3-4DE5-97BE-3CE06189B7CB"
	Friend Const CEquityStatistics_GUID As String = "491BF336-E367-4FAC-AD29-3A90E7C7FB4E"
	Friend Const CEquityRunDetails_GUID As String = "4628325D-6199-49D7-AFD1-7C30AF78B176"
	''' <summary>
	''' enuPrice_GUID (AF3F85FD) is separate from enuPriceUnit_GUID (C8B90A2C).
	''' </summary>
	Friend Const enuPrice_GUID As String = "AF3F85FD-F06E-4167-83B2-7426E1C81EE4"
	Friend Const enuFLGrid_GUID As String = "35A5B264-BAC9-4D8B-ADC2-5964882CF333"
	Friend Const enuDeleteData_GUID As String = "B2157A23-3744-4C33-B35A-F5A75785F694"

	'CyberCycles
	Friend Const TypeCCSymbol_GUID As String = "A5BC0D78-3BB4-491E-B8C4-157C8A76F500"

	'Trendlines
	Friend Const enuSignalAlertDirection_GUID As String = "ABF16B51-6781-4695-883E-83F685929340"
	''' <summary>
	''' TypePatterinfo_GUID, TypePatternData_GUID and TypePatternResult_GUID are three distinct
	''' names (D9CCFC1D, 555ED22E, 1E9B52D4). This one must be referenced exactly as spelled here,
	''' apart from case.
	''' </summary>
	Friend Const TypePatterinfo_GUID As String = "D9CCFC1D-BA85-438C-B126-B44C71C8DA44"

	''' <summary>
	''' enuImportType_GUID stands between two headed sections. No heading applies to it, which
	''' changes nothing about its identity.
	''' </summary>
	Friend Const enuImportType_GUID As String = "044AC032-A305-430A-A7A8-5E32E1EF1E87"
	'Pitchfork
	Friend Const enuPitchforkProp_GUID As String = "CA3DACC2-7819-491C-B187-AD62864FA5C0"

	'PCD
	Friend Const enuOutRangeProp_GUID As String = "AD94AD49-CAE7-40BA-BD4D-A2F511653442"


	''' <summary>
	''' Visual Basic identifiers are case-insensitive, so this "_Guid" spelling and
	''' "TypeOptionCurvesInfo_GUID" refer to the same constant. A new constant whose name differs
	''' from an existing one only in letter case would be a duplicate declaration and would not
	''' compile.
	''' </summary>
	Friend Const TypeOptionCurvesInfo_Guid As String = "43F5E0D8-6C4C-4D13-B983-5ECEDBCDB442"

	''' <summary>
	''' TypeTradePlanStateOrder_GUID, Virtual and Fulcrum (5E846611, 28E5CC15, 90904F9D) are
	''' independent of TypeTradePlanState_GUID (3691F0A1). The longer names do not extend its value.
	''' </summary>
	Friend Const TypeTradePlanStateOrder_GUID As String = "5E846611-D9E1-4042-A06F-DE2EAB87D2D5"
	Friend Const TypeTradePlanStateVirtual_GUID As String = "28E5CC15-6C64-4A2E-9FAB-ABE9BB73E7FD"
	Friend Const TypeTradePlanStateFulcrum_GUID As String = "90904F9D-9551-4B0E-AF47-8FDD5736A938"
	Friend Const enuHigherTimeframesMethod_GUID As String = "11FED1E7-2E54-497B-8359-0727161F1524"
	''' <summary>
	''' This name begins with "eenu". A search for names beginning "enu" will not find it, and it
	''' must be referenced with this spelling.
	''' </summary>
	Friend Const eenuPasteSymbolsAction_GUID As String = "A6F305B3-5E6F-4CA3-AD7A-93F3E969ABE3"
	''' <summary>
	''' enuOptionType_GUID (FA6B85F8) is separate from enuOptionsClass_GUID (A39012F2) and
	''' enuOptionTargetType_GUID (B211A52F).
	''' </summary>
	Friend Const enuOptionType_GUID As String = "FA6B85F8-CCD7-436B-A264-7D51C0F3BC48"
	Friend Const enuModelingDataUpdate_GUID As String = "C414D1F0-AF94-4F99-BCF2-812A390F914D"
	Friend Const enuNTBCalcPrice_GUID As String = "22B0C6DA-0E41-4455-85CD-F9DCBEAD5FCB"

	'NSUIDomain
	Friend Const enuEventPriority_GUID As String = "0AD47026-2FAE-4341-9026-9B71F0D86E99"
	''' <summary>
	''' enuSectorPlacement_GUID and enuEventPriority_GUID are the only entries under the NSUIDomain
	''' heading.
	''' </summary>
	Friend Const enuSectorPlacement_GUID As String = "3B05A632-F774-4E66-99A8-32059A2040C1"

	'Seasonality
	Friend Const enuSeasonalityPeriodicity_GUID As String = "518A9C10-3758-44F0-A2E6-D5E3E62226FF"
	''' <summary>
	''' enuSeasonalityFloatingPeriod_GUID (3A28A663) and enuSeasonalityPeriodicity_GUID (518A9C10)
	''' are enumeration identities. Both are separate from IOTSeasonalityDataGUID (F750241E).
	''' </summary>
	Friend Const enuSeasonalityFloatingPeriod_GUID As String = "3A28A663-4CC8-4EB5-9DC2-C4D7B0C74B56"

	''' <summary>
	''' Identifiers for the control base types. Like every other entry, each value must be distinct
	''' from all other values in the module.
	''' </summary>
	Friend Const ctlBase_GUID As String = "B0D49015-CA61-46E5-8D96-E78504F456D4"
	''' <summary>
	''' ctlNSListViewExtended_GUID (6318C362) and ctlVB6UserControlBase_GUID (3196D4E2) each differ
	''' from ctlBase_GUID (B0D49015).
	''' </summary>
	Friend Const ctlNSListViewExtended_GUID As String = "6318C362-BC38-4AEE-AEF3-249796F7CE71"
	Friend Const ctlVB6UserControlBase_GUID As String = "3196D4E2-F490-418E-8068-E7668F5E9EBB"

	'PeriodicCycles
	Friend Const CEntryDetails_GUID As String = "196799DD-2530-4CFB-9607-5DFD12116B6B"
	''' <summary>
	''' CEntryDetails_GUID, CChromosome_GUID, CPNFBox_GUID and CPNFColumn_GUID are single class
	''' identifiers with no paired interface value.
	''' </summary>
	Friend Const CChromosome_GUID As String = "C2988539-FA42-465B-A67E-F016A8998C39"
	Friend Const CPNFBox_GUID As String = "871B2D17-5CF6-4D56-A7ED-E998CD5AFF70"
	Friend Const CPNFColumn_GUID As String = "E7C61A66-4D08-4806-AFC1-FA964D0A3BE8"

	''Forms
	Friend Const frmBaseClassID As String = "57671688-AF81-4C33-B1DF-D48A4F8C451D"
	''' <summary>
	''' Each form carries three distinct values, named for its class, interface and events. If two
	''' of them were given the same value, those identities would coincide.
	''' </summary>
	Friend Const frmBaseInterfaceID As String = "C5D760D7-B267-4460-BA36-E23510554D4C"
	''' <summary>
	''' The event identifier F5F0C170 differs in its first group from both frmBaseClassID (57671688)
	''' and frmBaseInterfaceID (C5D760D7).
	''' </summary>
	Friend Const frmBaseEventID As String = "F5F0C170-9CD9-4CA9-9A8B-9763A94C2653"

	'PairTrader
	Friend Const IWorldManager_GUID As String = "6976723E-2D17-40A0-8BF1-BCB169B7E1BF"
	''' <summary>
	''' IWorldManager_GUID (6976723E) is separate from IWorld_GUID (9669EA2D) near the top, even
	''' though it sits under another heading.
	''' </summary>
	Friend Const IPairTraderModuleBase_GUID As String = "5C746884-8A29-43EA-AEE4-6ABE3C388360"

	'frmMsgBox
	Friend Const frmMsgBoxClassID As String = "646628A9-27CF-405D-94CD-B761CA5520E8"
	''' <summary>
	''' This form uses the same three-part pattern as frmBase, with its own values. Copying
	''' frmBase's values here would make the two forms share identities.
	''' </summary>
	Friend Const frmMsgBoxInterfaceID As String = "6D192F83-5627-4D5C-AC35-A3E18FE905DF"
	''' <summary>
	''' frmMsgBoxEventID (F16D269B) and frmBaseEventID (F5F0C170) share a leading "F" but then
	''' differ. Each form's triple must be taken from its own three constants.
	''' </summary>
	Friend Const frmMsgBoxEventID As String = "F16D269B-6177-457A-B5E9-76E60893F592"
End Module
