Option Strict Off
Option Explicit On

''' <summary>
''' Holds the COM identifiers passed to ComClass attributes, as frmUpdateRelease does with its pair.
''' COM clients bind to these IDs, so a GUID must stay fixed once a build has been registered. Every
''' value must also be unique, or two types collide in the registry.
''' </summary>
Module modGUIDs

	' PLEASE see the comments at the bottom of this file after modifing
	
	' These constants are used to make dll names generic to allow easy upgrades to QM
	'used to help make the dll's more generic for easy upgrade to QM-t
	
    Friend ReadOnly msLanguageDll() As String = {"\Dlls\VTLanguage100.dll"}


    ''' <summary>
    ''' This array runs parallel to masSystemDLLs and masProjectEnds. Entry i in all three belongs
    ''' to the same version, so keep them the same length and order when adding one.
    ''' </summary>
    Friend masProjectDLLs() As String = {"OTIndi2005.", "OTIndi2006.", "OTIndi2007.", _
         "OTIndi2008.", "OTIndi2009.", "VTIndi30.", "VTIndi40.", "VTIndi50."}

    ''' <summary>
    ''' Each name is its masProjectDLLs partner with Indi replaced by Systems, and the trailing
    ''' period is kept.
    ''' </summary>
    Friend masSystemDLLs() As String = {"OTSystems2005.", "OTSystems2006.", "OTSystems2007.", _
         "OTSystems2008.", "OTSystems2009.", "VTSystems30.", "VTSystems40.", "VTSystems50."}
    ''' <summary>
    ''' This is the suffix shared by the entries at the same index above. For example, "VTIndi40."
    ''' and "VTSystems40." both end in "40.".
    ''' </summary>
    Friend masProjectEnds() As String = {"2005.", "2006.", "2007.", "2008.", "2009.", _
        "30.", "40.", "50."}

	
	
    ''' <summary>
    ''' This is an absolute path, so it resolves only on a machine where that drive and file exist.
    ''' </summary>
    Friend Const PROJECT_ASSEMBLY_KEY As String = "V:\VB60\Dlls\Core.snk"
	''' <summary>
	''' Begins with a backslash, so it must be appended to a folder path that has no trailing one.
	''' </summary>
	Friend Const OTMDB As String = "\VelmeVik.otd"
	
	'IF you add a new one, add the corresponding line to the ProjectDictionary in VelmeVik.DLL
	'these declarations are so we dont have to hard code the GUIDS in VB6 coding or in ASP coding
	
    'GUID     Interface or Class Name

    Friend Const CBookClassId As String = "9B7B6178-BDC9-4217-B282-BCD123C7BF54"
    ''' <summary>
    ''' The class ID is the CLSID clients create the object by. The interface ID names the default
    ''' interface that ComClass builds from the public members. Changing those members under the
    ''' same ID breaks early-bound clients compiled against it.
    ''' </summary>
    Friend Const CBookInterfaceId As String = "87AF2E42-1A9A-4E7B-841E-5A3AF8C34C35"
	'GUID     Interface or Class Name
    Friend Const CChartClassID As String = "DBFB2895-38F7-4414-84B7-8ECDDE1C0514"
    Friend Const CChartInterfaceID As String = "AFC7D620-6AB8-45C2-A06A-6C23911CB059"
    ''' <summary>
    ''' Class, interface and event IDs map in that order to the three ComClass arguments. The event
    ''' ID names the interface through which COM clients receive the class's events.
    ''' </summary>
    Friend Const CChartEventID As String = "510AAB85-7B4D-43C5-B151-0371C06E0FD7"
    'GUID     Interface or Class Name
    Friend Const CChartTemplateClassID As String = "8B35670E-5702-41D9-9954-6EBE50C2A0A3"
    Friend Const CChartTemplateInterfaceID As String = "C6257656-A169-445D-9D3F-D6CD2C30F300"
    Friend Const CChartTemplateEventID As String = "84C18601-05B9-4DB6-B434-F877E1BBE8DE"
    'GUID     Interface or Class Name
    Friend Const CChartTemplateMgrClassID As String = "A86C33EE-29D3-466B-BFAE-4BEF878993FA"
    Friend Const CChartTemplateMgrInterfaceID As String = "3B40156B-F9AC-43DE-B4DF-028AA396558C"
    'GUID     Interface or Class Name
    Friend Const CCoreLibClassID As String = "806C2890-0E2C-4F44-95F0-D6D41164E826"
    Friend Const CCoreLibInterfaceID As String = "51E99CED-68D5-48F5-AC16-8E3EC539EE76"
    'GUID     Interface or Class Name
    Friend Const CPageClassId As String = "9A97EA35-C3A7-4C81-BA5D-EAAA89D81BA2"
    Friend Const CPageInterfaceId As String = "B73CAE3F-2EA2-4774-9309-EE4CBF38A681"
    'GUID     Interface or Class Name
    Friend Const CSeasonalityClassID As String = "4347638E-FCD3-48E7-A2F2-A93EB98C5EBD"
    Friend Const CSeasonalityInterfaceID As String = "5873F6DB-6805-4F4E-AA5A-F5F1428FAC87"
    'GUID     Interface or Class Name
    Friend Const CSymbolImportClassID As String = "02665D0B-1C73-4404-9B6E-3CF505B6EAE1"
    Friend Const CSymbolImportInterfaceID As String = "227F7A7F-50F7-4B69-8D05-95F8381C37E9"
    'GUID     Interface or Class Name
    Friend Const CTestingClassId As String = "C95D50B3-DE2F-4B91-8F9C-E90A478B45D5"
    Friend Const CTestingInterfaceId As String = "648027B1-94C2-4CDA-9F82-62189798AFFC"
    'GUID     Interface or Class Name
    Friend Const CTransformMultiplierClassID As String = "7313FC83-1B33-4A8C-8B10-67816A76B997"
    Friend Const CTransformMultiplierInterfaceID As String = "30BBC4AE-BC8E-4E4B-B910-46197AFD44E2"
    'GUID     Interface or Class Name
    Friend Const frmAboutClassID As String = "38063F60-09DB-429C-BB30-DEECB81DA2F6"
    Friend Const frmAboutInterfaceID As String = "570FCF8F-3724-4604-A022-59B88AF69529"
    'GUID     Interface or Class Name
    Friend Const frmChartClassID As String = "2EF5EB1F-8877-43B1-8A67-34F3D1E077D4"
    Friend Const frmChartInterfaceID As String = "A9ECA2B1-42C7-4951-988C-8722FD9205AB"
    Friend Const frmChartEventID As String = "618F0442-6F19-4C60-8408-99F1F37A8AF2"
    'GUID     Interface or Class Name
    Friend Const frmChartFloatingClassID As String = "4B0BBFA4-5394-4402-99EB-DE0B3F34B779"
    Friend Const frmChartFloatingInterfaceID As String = "18F695C8-50C6-4D3E-97A8-C05DDF88130C"
    Friend Const frmChartFloatingEventID As String = "E6342965-271C-40D1-871A-53DC98F99C95"
    'GUID     Interface or Class Name
    Friend Const frmChartOptionsClassID As String = "6170F089-B572-4BA0-A31E-F9EEA5CC7396"
    Friend Const frmChartOptionsInterfaceID As String = "40E4C834-C677-42C6-84DC-B0D8B4643BB8"
    'GUID     Interface or Class Name
    Friend Const frmConfirmConnectionClassID As String = "99846211-EE09-414C-A6FB-D127657B2750"
    Friend Const frmConfirmConnectionInterfaceID As String = "3B50B2A5-D703-4EEB-9FB9-3E90B554DFA9"
    'GUID     Interface or Class Name
    Friend Const frmDateBookmarksClassID As String = "92F076E8-D91E-4FFB-8904-2D72E4086612"
    Friend Const frmDateBookmarksInterfaceID As String = "9AD9C925-9C1E-4436-8CE8-513F54893671"
    'GUID     Interface or Class Name
    Friend Const frmDataPeriodsAddClassID As String = "864ABF6E-D68F-4C78-B20D-A9AEC583E20D"
    Friend Const frmDataPeriodsAddInterfaceID As String = "E248804E-5A9A-4DEA-B081-428569E97149"
    'GUID     Interface or Class Name
    Friend Const frmEditClockOptionsClassID As String = "C46B1DEF-3209-4AD5-AC63-9694927BE074"
    Friend Const frmEditClockOptionsInterfaceID As String = "B3E5658C-FEE9-4FFF-9ACB-C9027608A249"
    'GUID     Interface or Class Name
    Friend Const frmEditMapPropertiesClassID As String = "A860E07D-C6BD-4CF8-9F23-6057418158DD"
    Friend Const frmEditMapPropertiesInterfaceID As String = "53CAE24D-7CD5-4B55-B7DC-E9758388376B"
    Friend Const frmEditMapPropertiesEventID As String = "16FD7A03-460A-4511-A510-BE9DDA9FB885"
    'GUID     Interface or Class Name
    Friend Const frmEditTransformClassID As String = "54E39993-86BF-47EC-9281-625A59BB4CF3"
    Friend Const frmEditTransformInterfaceID As String = "04CAB8A9-F7D1-4B5D-A6E5-AC39B6A50D31"
    'GUID     Interface or Class Name
    Friend Const frmGetMyCDKeysClassID As String = "37CE4E45-41F5-4F3C-941F-1FA9E4EBBB1C"
    Friend Const frmGetMyCDKeysInterfaceID As String = "C175A745-94B0-4DC8-BA6C-60620191E243"
    'GUID     Interface or Class Name
    Friend Const frmImportSettingsClassId As String = "20ABFA09-FAE0-4FB2-AB00-9881CC72AE0B"
    Friend Const frmImportSettingsInterfaceId As String = "484E27B8-CB5B-44B0-B96E-DFE11832F3FE"
    'GUID     Interface or Class Name
    Friend Const frmLabModeBeginClassID As String = "850FC039-B7B1-4466-B85B-4BA79C6D283C"
    Friend Const frmLabModeBeginInterfaceID As String = "1A48536B-721B-424E-BDCF-943599794CF5"
    'GUID     Interface or Class Name
    Friend Const frmMsgBoxDontShowAgainClassId As String = "51677D2C-CF3A-43F1-9005-0B34FA518B95"
    Friend Const frmMsgBoxDontShowAgainInterfaceId As String = "0C6151B7-72D9-4D50-9C83-7120ECD5980A"
    Friend Const frmOptionsClassID As String = "78601957-EA47-4D15-BF8F-E693188B40DD"
    Friend Const frmOptionsInterfaceID As String = "A18267D5-FCB6-45FA-AE32-18F5BA7B86B2"
    'GUID     Interface or Class Name
    Friend Const frmPlottableSettingsClassId As String = "AB6F4D0E-1852-445D-A8A4-A9B62B5B514A"
    Friend Const frmPlottableSettingsInterfaceId As String = "74F9159A-E177-4B04-AFD4-42CA986DFFFD"
    'GUID     Interface or Class Name
    Friend Const frmPositionOptionsClassID As String = "327167BB-974E-49FC-A237-4B034190EE1C"
    Friend Const frmPositionOptionsInterfaceID As String = "B47AE2FC-CB05-4F54-95A1-889049A1DE7D"
    Friend Const frmPositionOptionsEventID As String = "76A13D48-AEC3-40A7-A47C-BC776CA5538A"
    'GUID     Interface or Class Name
    Friend Const frmQuickStartClassID As String = "9A6D9D90-7595-47BD-8D8F-D1866ADC1A4C"
    Friend Const frmQuickStartInterfaceID As String = "46586379-47A2-469F-B326-FBAB945EF81A"
    'GUID     Interface or Class Name
    Friend Const frmSelectSymbolLocClassId As String = "A41571A6-EDB5-4260-A823-A5984D07E3A4"
    Friend Const frmSelectSymbolLocInterfaceId As String = "7F5E3440-4E2C-4BE9-9CD0-00F9C99574F6"
    'GUID     Interface or Class Name
    Friend Const frmServerSettingsClassID As String = "91418152-E629-4653-81FC-36021AD51312"
    Friend Const frmServerSettingsInterfaceID As String = "D524A294-9EB5-488B-8921-8B7676082FE6"
    Friend Const frmServerSettingsEventID As String = "5F30C384-643C-41D7-BAD4-0380EF336493"
    'GUID     Interface or Class Name
    Friend Const frmStrategyNewClassID As String = "539D4B9D-D5CD-466D-8227-506A78574BAD"
    Friend Const frmStrategyNewInterfaceID As String = "B849804B-0FBE-4274-ADC4-FDC1FC5BDB96"
    'GUID     Interface or Class Name
    Friend Const frmToDoListClassId As String = "5735F774-A738-4276-8705-DCC043B5EF97"
    Friend Const frmToDoListInterfaceId As String = "AE397C1D-372A-40D4-9D8F-4C284DE25949"
    'GUID     Interface or Class Name
    Friend Const frmTransformMultiplierClassID As String = "C6D36500-7E1E-496F-AB33-74CEF151EF48"
    Friend Const frmTransformMultiplierInterfaceID As String = "4A3A5BB9-40BB-48F9-BA95-66AB10633588"
    'GUID     Interface or Class Name
    Friend Const frmTimeframesClassID As String = "E8354EB4-D95E-44D1-A885-F155949C4B29"
    Friend Const frmTimeframesInterfaceID As String = "A52B0EF5-B7E7-41C2-87E7-EFA90BF8B8FF"
    ''' <summary>
    ''' frmUpdateRelease's ComClass attribute uses this pair, so the library must be registered
    ''' again after either one changes.
    ''' </summary>
    Friend Const frmUpdateReleaseClassID As String = "9FF3BB81-286C-46A9-A8BE-E29F1B27A056"
    Friend Const frmUpdateReleaseInterfaceID As String = "21797EBC-EF60-463A-A4FC-0C79B6AE2FDC"
    'GUID     Interface or Class Name
    Friend Const IVTMDIMain_GUID As String = "36F60583-7385-4514-B2C5-5435F2BEA55D"
    ''' <summary>
    ''' These interface IDs stand alone, with no class or event partner, and each must still differ
    ''' from every other value here.
    ''' </summary>
    Friend Const IVTEXE_GUID As String = "574EE940-1B83-4292-B6C1-070BB752687D"
    Friend Const IVTMDIMainUI_GUID As String = "20DB1B68-0FC8-4415-B1B2-C2C2C6E195AA"
    Friend Const IVTLaunch_GUID As String = "89878068-C28A-475F-BB4A-97FCCA2827FA"
    'GUID     Interface or Class Name
    Friend Const CSecurityClassId As String = "824D97DE-15D5-4ED1-98DD-95084B59B2AD"
    Friend Const CSecurityInterfaceId As String = "5F34D434-4F2B-4E96-AB3A-7E59FA4ABC45"
    Friend Const CSecurityEventID As String = "293193B6-A931-4AF3-AC82-E5D538898757"
    'GUID     Interface or Class Name
    Friend Const CSecurityDescriptorClassId As String = "A32F7E47-16C6-4243-A7CD-B4EBBB3D7811"
    Friend Const CSecurityDescriptorInterfaceId As String = "A67EBA14-E781-450B-BA4E-BAD68FBD09A2"
    'GUID     Interface or Class Name
    Friend Const CDirectoryTreeClassID As String = "57767722-AF70-40E0-B36B-9BD84F9CA742"
    Friend Const CDirectoryTreeInterfaceID As String = "D5AB8077-ED04-45E2-835C-0BC87CDD9F70"
    'GUID     Interface or Class Name
    Friend Const ctlCmbPC_GUID As String = "3AD15D55-74B1-4A55-80D1-D76E0F07C63D"
    Friend Const ctlPlottableSettings_GUID As String = "979E0413-5D9E-4ED4-B0C6-0FD8BB599658"
    'GUID     Interface or Class Name
    Friend Const CPlotTemplateCollectionCoreClassId As String = "F242B6BE-30E3-4739-BC43-71C33D7D2087"
    Friend Const CPlotTemplateCollectionCoreInterfaceId As String = "A25D7CE7-E6D6-47EE-ACF9-4DE294523354"
    'GUID     Interface or Class Name
    Friend Const ctlCmbPCClassId As String = "81BB011F-4B4A-4C08-BD3E-7A837B331265"
    Friend Const ctlCmbPCInterfaceId As String = "AADC1B94-C0FB-4F6B-8818-BE9DC8208FF3"
    Friend Const ctlCmbPCEventID As String = "738E7636-1290-4A1D-AA2A-B30308154D0F"
    'GUID     Interface or Class Name
    Friend Const frmForexContractClassID As String = "68B4BB14-E2EE-4CCE-AC36-8189375D7D35"
    Friend Const frmForexContractInterfaceID As String = "9C82CFF9-E550-48FB-9954-515193A35B43"
    Friend Const frmForexContractEventID As String = "A683A4CD-401C-40E5-B798-E800F565A257"
    'GUI    Interface or Class Name
    Friend Const frmSymbolListClassId As String = "F11C1267-BE30-46B4-B916-E049D52D764B"
    ''' <summary>
    ''' Visual Basic names are case-insensitive, so the mixed Id, ID and id spellings in this file
    ''' make no difference when referencing these constants.
    ''' </summary>
    Friend Const frmSymbolListInterfaceid As String = "3C7F7500-2F9F-4C1A-B7BB-81AD4049BBE4"
    'GUI    Interface or Class Name
    Friend Const frmAddGroupClassID As String = "5A2D0972-3F1A-4A8C-B920-854DB9A1785C"
    Friend Const frmAddGroupInterfaceId As String = "AD0BD383-B1F2-40EE-88F7-819C983B885D"
    Friend Const frmAddGroupEventID As String = "A53199DA-5267-411F-AF9C-F88022B8D9B3"
    Friend Const frmAddIndicatorColumnClassID As String = "FB11BFCB-2DAC-4D2C-BC2E-B02A9C396531"
    Friend Const frmAddIndicatorColumnInterfaceID As String = "AB4BD3B9-4823-4674-BC2E-04A0E6964F93"
    'GUID     Interface or Class Name
    Friend Const frmAddLeadingIndicatorClassID As String = "385B2408-5696-4673-8E06-A87EA3FCF5A9"
    Friend Const frmAddLeadingIndicatorInterfaceID As String = "BB70C6D4-F4D8-4531-A1E4-D9FEEE9B6345"


    ''' <summary>
    ''' This ID has no class or interface partner, and like the pairs it must never be reused for
    ''' another type.
    ''' </summary>
    Friend Const enuEditChartGUID As String = "7161774C-4558-4909-9802-EE8D8FB9C77C"

    'GUID    Question Style Uses
    Friend Const enumQuestionStyleGUID As String = "68A47BC8-BDEB-4AF2-8418-D24AE945D7F3"
    'GUID    Question Results Uses
    Friend Const enumQuestionResultGUID As String = "0CD2749D-031D-4C6A-9E1B-6DCFD3A01611"
    Friend Const enuTemplateCategoryGUID As String = "0686C3BF-D473-4DD1-AD91-A7918F266416"
    Friend Const enuTemplateUpdateGUID As String = "9826618C-5B90-4A92-B6B0-F9963E0B8C14"


    ''' <summary>
    ''' Each pair here is the same CLSID and default-interface combination as above, so give new
    ''' entries a freshly generated GUID rather than an edited copy.
    ''' </summary>
    Friend Const CDataSettingsClassID As String = "7E2213A8-7057-4CB1-B436-C411626B1EC9"
    Friend Const CDataSettingsInterfaceId As String = "0DBD4273-06A9-486F-A51C-C4DB15A1990D"
    'GUID     Interface or Class Name
    Friend Const CMoneyZoneClassID As String = "A1472476-C116-4191-9729-CB1605D1FB4D"
    Friend Const CMoneyZoneInterfaceID As String = "E55BAE8B-6F7F-49BC-8651-1FCDF9C3E224"
    'GUID     Interface or Class Name
    Friend Const frmNirvanaAccountSettingsClassID As String = "143ABB27-25D5-4CD4-8C0E-0BD342BAFCAF"
    Friend Const frmNirvanaAccountSettingsInterfaceID As String = "B83AFB1F-B022-4ED6-A73B-DE9100CC0DED"
    'GUID     Interface or Class Name
    Friend Const frmSymbolClassID As String = "C9F1FE58-8464-4437-9DFB-5F4785D63CAD"
    Friend Const frmSymbolInterfaceID As String = "AE5C74D8-1EA0-4846-A33D-496CA6D7FC33"

    ' If you add a new GUID to this file, go do the following
    ' * (In VB 6) put it in the proper place in VelmeVik.DLL's ProjectDictionary class
    ' * (In VB 6) update the lines like "<!-- #INCLUDE FILE="_productSpecificForms/SetOutputControlAll.asp" -->" in Customer.dsp
    ' * (In VB 6) add it to GetALLGUIDsASPCode if it's a user-creatable form
    ' * (In VB 6 and assuming it's a user-creatable form) add it to CWorkspaceStateWriter.WriteAllLayouts
    ' * (In Forms) In frmShowAllLayouts.InitAvailableFormsBase add it to have it appear in the "Show all layouts" Window
    ' * (In VB 6) add a DoUpgradeXXXXForm function in CWorkspaceStateUpgrade to have it get placed in the appropriate layout during an upgrade
    ' * (In VB 6) add it in CUserAccess.aReadOnlyForms subroutine if you want it to appear in the Accessible Forms dialog as read-only-accessible
    ' * (in VB 6) add it in CUserAccess.aReadWriteableForms subroutine if you want it to appear in the Accessible Forms dialog (as writeable)
    ' * (In three places in "Toolbar Studio/Data Modules/dmSession.dsr") add it under the appropriate var_qs 
    ' * (In VB 6 modGUIDs.bas) put it in msProjectCode and in g_asAllForms. Also, if app_id by that name does not exist in the db, add a line in SpecialInstallCoreApps.sql
End Module
