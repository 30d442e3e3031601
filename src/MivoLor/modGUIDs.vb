' Holds fixed GUID strings for the project's components. Each string is in the hyphenated
' 8-4-4-4-12 hex form without braces. Most components get a triple of class, interface and event
' identifiers, while CNSDataLib, CLSNSData, CIni and frmOmniScan have only a class and interface
' pair. The members are Friend Const, so they are visible only inside this assembly and their
' values are fixed when the assembly is compiled.
Option Strict On
Option Explicit On


Public Module modGUIDs
	''' <summary>
	''' This pair and the CLSNSData pair have no matching event identifier.
	''' </summary>
	Friend Const CNSDataLibClassId As String = "4D5008F4-3A5C-4B6B-93F6-08831294A85A"
	Friend Const CNSDataLibInterfaceId As String = "4C7FB2AC-6E23-419C-8819-5624118CA95E"
	Friend Const CLSNSDataClassId As String = "EEA062CF-0626-4BF3-B29A-881184BFC312"
	Friend Const CLSNSDataInterfaceId As String = "BB16D050-C03D-4F37-B4AC-9BC9867E7807"
	Friend Const CBatchDownloadClassID As String = "5140AA48-51A9-42FC-8439-649B66CF2A55"
	Friend Const CBatchDownloadInterfaceID As String = "9A2C7C01-5B90-4FE9-8F15-E19FC7FBD151"
	Friend Const CBatchDownloadEventID As String = "01F52A90-F1F9-4490-9B50-AEC47E252173"
	''' <summary>
	''' The CIni identifiers are another pair with no event constant.
	''' </summary>
	Friend Const CIniClassId As String = "5D654168-2564-4D12-9D7C-09000FD2B3CC"
	Friend Const CIniInterfaceId As String = "68229A0F-33E7-4351-AE87-49212CF141ED"
	''' <summary>
	''' The EOD set names its third member EventsId rather than EventID, and references must use the
	''' exact spelling declared here.
	''' </summary>
	Friend Const CEODNSDataClassId As String = "E912A8B6-7E0F-4A1B-BF63-20DF9924E530"
	Friend Const CEODNSDataInterfaceId As String = "2066BF17-5260-4DF1-B0EE-96A0527830A1"
	Friend Const CEODNSDataEventsId As String = "E466678C-600A-4927-B02C-CE18CC19EAD1"
    ''' <summary>
    ''' The ctlOmniScans and ctlOmniScansV2 sets hold distinct values, so the two versions never
    ''' share an identifier.
    ''' </summary>
    Friend Const ctlOmniScansClassId As String = "D4E504F9-FB1D-4A46-A7D5-6FF221D42386"
	Friend Const ctlOmniScansInterfaceId As String = "4FB46D63-8120-4F25-A7E9-80018B9FBD0B"
	Friend Const ctlOmniScansEventID As String = "666E321F-511B-423E-956F-3FC867CCC3CA"
    Friend Const ctlOmniScansV2ClassId As String = "C4D98278-E63B-4CF8-935C-4228C3AAE2C7"
    Friend Const ctlOmniScansV2InterfaceId As String = "48AD228E-23EA-4CFE-8715-155769F59A98"
    Friend Const ctlOmniScansV2EventID As String = "A57F6B35-262C-4BB5-BFD6-D22319AFFDA4"
	''' <summary>
	''' frmOmniScan has a class and interface id only, with ClassID in upper case unlike most
	''' neighbours.
	''' </summary>
	Friend Const frmOmniScanClassID As String = "8FA0D783-BEF6-4750-888B-BA7B75E6D812"
	Friend Const frmOmniScanInterfaceId As String = "483D2F6A-8554-4CED-8566-6A6A6CC2FAD8"
	Friend Const COmniScansClassId As String = "81FF1D6D-D11C-4B29-AC1C-F4A3AD97F835"
	Friend Const COmniScansInterfaceId As String = "A8B3B0E4-7D13-47E2-8B90-0ABC5139E603"
	Friend Const COmniScansEventID As String = "C4DB4A00-3C0E-4485-B355-1FF3A124BCE3"
	Friend Const frmImportScansClassId As String = "F56B5E62-C938-49BB-A1A8-20330629C0BC"
	Friend Const frmImportScansInterfaceId As String = "AF044E4A-96B5-4567-86FE-1B6FA11B1809"
	Friend Const frmImportScansEventId As String = "C08E5EFC-0B06-45DC-983D-94E1A7160622"
	''' <summary>
	''' The COS_ prefixed sets each follow the full triple pattern, one triple per name, with no
	''' value repeated among them.
	''' </summary>
	Friend Const COS_SymbolListMgrClassId As String = "67D855F5-11C2-4FEE-B6B3-3A5204DE2514"
	Friend Const COS_SymbolListMgrInterfaceId As String = "4DC480D7-BC13-4FFF-8CE1-399598622904"
	Friend Const COS_SymbolListMgrEventID As String = "7E8EE8D7-C416-455B-A553-FB949D3060A4"
	Friend Const COS_SymbolListClassId As String = "8921ECBA-7D6B-4928-9AF0-A639BD7D6BCC"
	Friend Const COS_SymbolListInterfaceId As String = "6A2F9BB2-D4B0-4196-B9CA-EEC0F64C65B8"
	Friend Const COS_SymbolListEventID As String = "44A8F5F2-600D-4330-9BB8-2BC194C7D535"
	Friend Const COS_SymbolListFolderClassId As String = "82B20276-5436-4A78-ADD2-1F645ADBB309"
	Friend Const COS_SymbolListFolderInterfaceId As String = "78D3893B-53EA-4CD2-8DFB-E4D0D3F338C9"
	Friend Const COS_SymbolListFolderEventID As String = "7C2F729A-8B52-4D5E-A73B-0D67B7A70D3B"
	Friend Const COS_SymbolListFolderCollClassId As String = "8DAB81EB-7FCC-42C0-8851-79B0758910DC"
	Friend Const COS_SymbolListFolderCollInterfaceId As String = "6EDEA3CC-E5F1-44CE-9953-EC81EDA11617"
	Friend Const COS_SymbolListFolderCollEventID As String = "EA89BE1C-9B08-4CD4-88C3-629B2BBBD895"
	Friend Const COS_SymbolListCollClassId As String = "0D327CC9-A87F-4D81-AEF0-915D46FFB46C"
	Friend Const COS_SymbolListCollInterfaceId As String = "F045870C-3D8E-43A6-815C-CCFCC8430079"
	Friend Const COS_SymbolListCollEventID As String = "EF4B0EF6-3867-47D4-8F04-5256BAC7BCE4"
	Friend Const COS_CriteriaRuleClassId As String = "C025D77D-9E67-4971-A7DB-757C0A745B34"
	Friend Const COS_CriteriaRuleInterfaceId As String = "FAD1F1F1-EBAA-48C9-A134-6BA274F4A9AB"
	Friend Const COS_CriteriaRuleEventID As String = "E9CDBA59-8EC8-4773-A6F3-DEEF323D505D"
	Friend Const COS_CriteriaRuleCollClassId As String = "EC00DB8B-0AB1-45F7-92EE-4FF63AC5489A"
	Friend Const COS_CriteriaRuleCollInterfaceId As String = "F98E7216-DCD9-4147-9ED8-9248E50FB316"
	Friend Const COS_CriteriaRuleCollEventID As String = "FC80245D-9338-43D0-8D21-E9114C7D41A3"
	Friend Const CCustomGroupClassId As String = "DC234881-E6A7-4383-80C1-605D4AF0994C"
	Friend Const CCustomGroupInterfaceId As String = "B22DFC1B-23ED-41BC-BC45-DEFD10B206C0"
	Friend Const CCustomGroupEventID As String = "D4F37F55-7CC6-4341-B67E-0D673C191635"
	Friend Const CCustomGroupManagerClassId As String = "A064CED9-6E65-4E57-9876-3756C8ABE199"
	Friend Const CCustomGroupManagerInterfaceId As String = "3076864D-7519-4950-B9AC-B728031548A9"
	Friend Const CCustomGroupManagerEventID As String = "F8A00534-3D43-4541-B6E2-706FEE553AC6"
	Friend Const CCustomGroupCollectionClassId As String = "DC481AC8-E2B3-4FAD-93DC-5540601B5026"
	Friend Const CCustomGroupCollectionInterfaceId As String = "059E4C4A-1A8E-45A3-8D18-6A4A6644DCE0"
	Friend Const CCustomGroupCollectionEventID As String = "9AF4C121-8B06-4E31-851B-792500C0D87E"
	Friend Const CNSSymbolClassId As String = "063AF20D-F0F9-4AA8-914C-D1DD54DA3260"
	Friend Const CNSSymbolInterfaceId As String = "897CA875-A2A9-40B8-84B9-E96532471F49"
	Friend Const CNSSymbolEventID As String = "78F1B8E7-8A9E-48F1-934B-16D5B35A45F2"
	Friend Const CSecurityClassId As String = "F260F3F3-A59F-4B52-81E4-49B321A19552"
	Friend Const CSecurityInterfaceId As String = "946B0A50-714A-4874-B17E-F4A21269BFC8"
	Friend Const CSecurityEventID As String = "E6A1C0A0-48D0-47CD-8F78-63F5F525DA24"
	Friend Const CSubscriptionClassId As String = "3431D9E2-EB11-4E1F-BB4F-7C24155FBFCF"
	Friend Const CSubscriptionInterfaceId As String = "3CA21092-1FF6-4E07-AD82-C149A7C303D7"
	Friend Const CSubscriptionEventID As String = "5FCDF990-15DC-4F48-876C-69AD080A293B"
	Friend Const CSubscriptionCollectionClassId As String = "0EE519D8-D961-4C55-9697-C03C52E510FB"
	Friend Const CSubscriptionCollectionInterfaceId As String = "D631B17A-C5A0-41FC-AFE8-CEB50899E5C6"
	Friend Const CSubscriptionCollectionEventID As String = "FE4190D7-2D86-4A1E-9143-83B9106A8329"
	''' <summary>
	''' This triple also uses the EventsID spelling.
	''' </summary>
	Friend Const CMarketScansManagerClassId As String = "3D9AB590-7287-449F-B3B3-84A690D30EE9"
	Friend Const CMarketScansManagerInterfaceId As String = "B01A18E2-E663-4E33-AA57-962EB7D99819"
	Friend Const CMarketScansManagerEventsID As String = "0A1DD7B4-1090-4D54-8572-F4BB586BAD38"

	''' <summary>
	''' The frmAdd form sets use the ClassID and InterfaceID capitalisation, and each has its own
	''' event identifier.
	''' </summary>
	Friend Const frmAddMarketScansGroupClassID As String = "4A0745C0-E69A-484E-8F09-241255ECE016"
	Friend Const frmAddMarketScansGroupInterfaceID As String = "2BEBF22E-587C-410E-BBA5-1253D103B9E4"
	Friend Const frmAddMarketScansGroupEventID As String = "D25CC674-DF60-48E0-B67D-890E3A3A851A"
	Friend Const frmAddCorrelatedGroupClassID As String = "7482656B-D210-44B3-B42D-B06686632BFD"
	Friend Const frmAddCorrelatedGroupInterfaceID As String = "EA855F47-17C6-49ED-81CF-BF57BC96FBE8"
    Friend Const frmAddCorrelatedGroupEventID As String = "A7B5D1C9-C513-40CC-9974-123161877063"

	''' <summary>
	''' COmniVestAccountsManager mixes ClassId with InterfaceID and EventsID, so a name must be
	''' copied exactly when referenced.
	''' </summary>
	Friend Const COmniVestAccountsManagerClassId As String = "AB1F0D63-E49E-4A83-BC91-938417FEDD4E"
	Friend Const COmniVestAccountsManagerInterfaceID As String = "F2227D98-5D6C-485A-A59C-9183FB562699"
	Friend Const COmniVestAccountsManagerEventsID As String = "8806295B-1F3E-49A1-A712-0404CA13F022"

End Module
