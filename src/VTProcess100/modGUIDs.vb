''' <summary>
''' Holds the fixed COM identifiers for the assembly: an assembly ID, plus a class ID and an
''' interface ID for each COM-visible class, with an extra event ID for CSecurity and a lone IGroup
''' identifier. CSymbolMgr shows how they are used, passing CSymbolMgrClassID and
''' CSymbolMgrInterfaceID to its ComClass attribute. Attribute arguments must be compile-time
''' constants, which is why these are Const. Since none of them has an As clause, each takes its
''' type, String, from its literal. COM clients bind to these values after registration, so changing
''' one breaks compatibility with existing clients.
''' </summary>
Module modGUIDs
    Friend Const PROJECT_ASSEMBLY_KEY = "V:\VB60\Dlls\OTProcess.snk"
    Friend Const ASSEMBLY_GUID = "9B96C8DF-3BE9-4F26-B3CB-237061DE9905"

    'Classes

    Friend Const CAnalyzeClassID = "1C304BB3-71F8-4C86-B105-A368AAE1C6F2"
    Friend Const CAnalyzeInterfaceID = "751B9F9E-09D2-4AE3-9C64-15E30E4ABB29"

    Friend Const CAnalyzeServerClassID = "AA22E728-97EF-494E-81CE-5E81FBB8C1C2"
    Friend Const CAnalyzeServerInterfaceID = "56FF1E1E-AD30-43E8-86C2-7A0579F6954E"

    Friend Const CCOTCommodityDataClassId = "25C4F1E8-1EBD-4B6E-9E04-5B8BB5070AD6"
    Friend Const CCOTCommodityDataInterfaceId = "4EFF1ADD-A9BC-4C4D-92D1-C7003682E269"

    Friend Const CCOTDataClassId = "BF323357-1A21-4EDD-971D-F6F14DE78216"
    Friend Const CCOTDataInterfaceId = "F13BC9D6-12B3-4C41-B862-E42BBB45C802"

    Friend Const CDataServerClassID = "0CF1D616-A014-4EE2-B04A-A5E010276F0C"
    Friend Const CDataServerInterfaceID = "BA040279-B821-4015-B5CE-0DE34D3F8081"

    Friend Const CDPMgrClassID = "B16B417F-FCC5-4FB6-A767-4DA6026BBD6A"
    Friend Const CDPMgrInterfaceID = "B69F1589-7C8D-44BB-93D0-C1D65C810227"

    Friend Const CGeometryClassID = "FE1EE4AF-F23F-49BC-828A-12537A365252"
    Friend Const CGeometryInterfaceID = "F6BEEF08-1C91-4CD5-83A3-4E8BEFC1C8AD"

    Friend Const CGeometryServerClassID = "C7BB238B-865D-4E64-AFA6-88B1521C9107"
    Friend Const CGeometryServerInterfaceID = "1BBA495C-34F7-4486-B43F-19314401A485"

    Friend Const CGlobalsClassId = "158A2FDC-96FE-4D75-A89E-F75C517ED5BA"
    Friend Const CGlobalsInterfaceId = "7D3B2A5C-22AB-450E-AB9E-CB60237C43FF"

    Friend Const CGraphicalObjectsClassId = "4458BF40-07F7-430F-9026-3C693FF51DE4"
    Friend Const CGraphicalObjectsInterfaceId = "8D603EA2-73D5-4CCD-8F1B-C753E8FD8DE8"

    Friend Const CPersistenceGOClassId = "4A11C077-760D-4B0D-9DE9-7180CFBB74FC"
    Friend Const CPersistenceGOInterfaceId = "635B12F1-838C-499F-8369-79E968B8366A"

    Friend Const CProcessGlobalsClassID = "17A8BF87-4380-4A9D-B6BD-71D526700F5F"
    Friend Const CProcessGlobalsInterfaceID = "1B380BBF-B80A-4956-9C11-7BCA2FDEAA83"

    Friend Const CProcessLibClassID = "9A3F8AF4-265D-49DB-A548-0AD70878B6C4"
    Friend Const CProcessLibInterfaceID = "C64EFFCA-75CE-46B3-9897-4EBD4D56EF60"

    Friend Const CProfileClassID = "53D08D07-2B2C-40C7-8CD6-3CB734C12857"
    Friend Const CProfileInterfaceID = "A6C7B497-4069-4145-9DDB-A9B097A80C8B"

    Friend Const CRTDataClassID = "3DB9AD78-C703-4A06-8462-1D0B8589159D"
    Friend Const CRTDataInterfaceID = "24D1F27F-365D-4C81-B4EE-C1D57AB87DF4"

    Friend Const CSeasonalityClassId = "7FD938CB-EB08-40A8-97FB-649182DC6776"
    Friend Const CSeasonalityInterfaceId = "8611847D-D887-4565-A134-1A357DF43837"

    Friend Const CSeasonalityDataClassId = "2D092B19-35E6-4589-BD34-784BB9BEC3C6"
    Friend Const CSeasonalityDataInterfaceId = "AE8C74D3-1B63-4BFA-B722-0AF240555B8E"

    Friend Const CSecurityClassId = "90E899C7-31F1-42A7-9472-155566BF8BE5"
    Friend Const CSecurityInterfaceId = "4092E972-2479-48E0-B76E-D8096DE0798A"
    Friend Const CSecurityEventID = "E864322C-12DC-4FD6-9A15-2CC2B04DF56E"

    Friend Const CSymbolClassID = "215BDCD6-7AB6-4C8D-B9D7-438DF7B0D6C4"
    Friend Const CSymbolInterfaceID = "E7D61F88-7493-42E6-B1DA-B4B8DF15F3C2"

    Friend Const CSymbolMgrClassID = "B0F68BEC-8F01-4825-9909-179D822C12B9"
    Friend Const CSymbolMgrInterfaceID = "8F4FBDA5-9E69-45C4-8262-8182F3E1C1A8"

    Friend Const CTransformClassID = "5104D45A-1558-4CDF-88DD-2A59DB0D809F"
    Friend Const CTransformInterfaceID = "AE1E45EC-DAD9-48B2-93C7-8DC37F59E1C2"

    Friend Const IGroup_GUID = "A886A8D8-8D1D-4EBE-84E6-2C02C656C168"

End Module
