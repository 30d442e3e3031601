''' <summary>
''' Holds fixed GUID strings as Friend constants, so they can be referred to only from inside this
''' assembly. Most come in sets named after one type: a ClassId with an InterfaceId, and for four of
''' those types an EventID as well. Single _GUID values stand alone for controls, enumerations, some
''' other types and interfaces. Nothing here computes or changes a value. Because they are
''' constants, they can be used wherever Visual Basic requires a constant expression, such as
''' attribute arguments.
''' </summary>
Module modGUIDs

    'IMPORTANT: IF OBJECTS CAN CHANGE IMPLSPECS WITH VERSION CHANGE MAKE SURE TO INCR TRAILING VERSION NUMBER OF ASSEMBLY GUID
    Friend Const ASSEMBLY_GUID As String = "85B1A26F-315C-4353-B8C0-152075A6E0BC" 'Stratsrv.dll

    ''' <summary>
    ''' Controls carry one GUID each, with no separate interface or event ID defined in this module.
    ''' </summary>
    Friend Const ctlDropDownButton_GUID As String = "C406AE19-1C6B-4138-A093-E3CCAA821025"
    Friend Const ctlHistogramPlot_GUID As String = "D516CE16-5CB5-4958-8086-BB3899B1F58C"
    Friend Const ctlCurvePlot_GUID As String = "7779DFA0-8650-4831-ABA1-79BCAC36CD0E"
    Friend Const ctlPlottableSettings_GUID As String = "CCB91DF6-B09A-4A06-8504-13D911DD6411"
    Friend Const ctlThreadSynch_GUID As String = "98F35369-043B-4FC7-BD13-2783B5F555EF"

    ''' <summary>
    ''' Class and interface IDs are matched only by their shared name prefix, ClassId for one half
    ''' and InterfaceId for the other, so renaming one half without the other breaks the pattern the
    ''' rest of the module follows.
    ''' </summary>
    Friend Const CBusyClassId As String = "0C66311A-CA53-410A-94D6-61A55B0A1547"
    Friend Const CBusyInterfaceId As String = "7FB1FDC8-7A89-4574-8CD6-EDAC2484D13D"

    ''' <summary>
    ''' CContextMenu is one of four sets with a third EventID string; CMenuItem, ctlCmbPC and
    ''' frmDataPeriodsAdd are the other three.
    ''' </summary>
    Friend Const CContextMenuClassId As String = "9DC06027-5350-4A93-B4C8-6F0FCD24508B"
    Friend Const CContextMenuInterfaceId As String = "04119929-F22D-49BF-A80E-04882B89BCA3"
    Friend Const CContextMenuEventID As String = "29C19A06-6131-4277-A084-6E290B31DE39"

    Friend Const CGlobalsClassId As String = "37652996-152D-4B31-9781-BF19D4094080"
    Friend Const CGlobalsInterfaceId As String = "90917760-8313-4F32-B184-659AA16CB1F0"

    Friend Const CIniClassId As String = "059AD19D-B38E-441E-8FCA-3C62221C41B9"
    Friend Const CIniInterfaceId As String = "42AA57E8-FE39-4B7B-B1EB-D80733B7EE03"

    Friend Const CMenuItemClassId As String = "292EDD07-DBA5-460E-85D2-56E48417CD59"
    Friend Const CMenuItemInterfaceId As String = "D92CA9A9-9953-4719-9129-CC4EAC9F0A24"
    Friend Const CMenuItemEventID As String = "91910A65-6140-4A32-85E5-8729B11D5FBE"

    Friend Const CPeriodClassId As String = "2397F751-2B3D-4D30-B446-6EC3148CBE63"
    Friend Const CPeriodInterfaceId As String = "EF7CF6DB-4FDB-4E28-AAD1-7DB8279EF55A"

    Friend Const CPlotTemplateCollectionClassId As String = "219DFC22-E406-4CAC-B782-974B446F4958"
    Friend Const CPlotTemplateCollectionInterfaceId As String = "00DE9941-EF5F-41D9-AF6E-7729EC9F1A10"

    Friend Const CPluginsClassId As String = "B6250F63-B046-42D5-BE94-F1B8B172B259"
    Friend Const CPluginsInterfaceId As String = "4478B763-B545-468C-A4BA-8FC8965C6DF4"

    Friend Const CProfitDataClassId As String = "F862D907-CD74-4D02-951B-E621E05AC819"
    Friend Const CProfitDataInterfaceId As String = "C81B3CA6-F538-4B98-B734-995106B0EEF8"

    ''' <summary>
    ''' Some names end in ID and others in Id; Visual Basic identifiers ignore letter case, so code
    ''' may refer to these constants in either spelling.
    ''' </summary>
    Friend Const CProfileDSSSettingsClassID As String = "7CE5C37D-5041-44D1-8662-2319DC412A46"
    Friend Const CProfileDSSSettingsInterfaceID As String = "106A9C1E-087A-405D-AF0E-B0656957D5F6"

    Friend Const CSecurityDescriptorClassId As String = "2073630D-C2C5-440B-BF5B-14C59007D029"
    Friend Const CSecurityDescriptorInterfaceId As String = "89197C82-B759-4C34-B0C5-53BF03285512"

    Friend Const CSignalsClassId As String = "859DD57F-7BC8-40E8-BD2F-67AF883F7036"
    Friend Const CSignalsInterfaceId As String = "21B0A359-3C97-4DD2-9472-A5B6F69EDD80"

    Friend Const CSQLClassId As String = "5992F34B-C6D0-4DB0-914C-08EDAE475624"
    Friend Const CSQLInterfaceId As String = "1F6886FB-8CF3-45C1-84EE-6CEB964A3B6C"

    Friend Const ctlCmbPCClassId As String = "1BCC7948-242F-4BA7-8B07-06B9708A7A0B"
    Friend Const ctlCmbPCInterfaceId As String = "2E22AFD8-DC0C-4779-9644-C37761567C1A"
    Friend Const ctlCmbPCEventID As String = "6487AEC0-090F-4C9E-A97C-CDB6742A1773"

    Friend Const CUtilityClassId As String = "E6FA15D3-5BF7-465C-9892-8605A26A6746"
    Friend Const CUtilityInterfaceId As String = "C9203EAA-A8D4-4D23-9CFB-903B2DCD49FB"

    ''' <summary>
    ''' Enumeration GUIDs stand alone, each named after its enumeration with a _GUID suffix and with
    ''' no interface ID beside it.
    ''' </summary>
    Friend Const enuMultiSelect_GUID As String = "57550A93-290F-4EA9-868B-78554BFD16F6"
    Friend Const enuOSVersion_GUID As String = "A8F113D9-566C-47D8-8BD1-9F1230BC4137"
    Friend Const enuCPeriodDescription_GUID As String = "1AAC07C2-CFF3-4D5E-B765-7A40F9A30BEE"
    Friend Const enuSigSign_GUID As String = "E5FF9AC8-2EE7-4F8E-B3AA-F0A47D71E484"

    ''' <summary>
    ''' These types get a single GUID each, with no class and interface pair in this module.
    ''' </summary>
    Friend Const ListItem_GUID As String = "A81A5D8A-C168-4E6A-8E43-BF002BD8C01A"
    Friend Const TypeProfit_GUID As String = "E9810270-8BF8-47F0-A4D3-D3DF12FDF6FB"
    Friend Const TypeProfitStats_GUID As String = "69CF9A76-2083-4BB1-AE74-75FD28766D8C"

    Friend Const CProfileClassID As String = "2964B4E9-5FA9-4BFA-8F49-2F42F3BDCE70"
    Friend Const CProfileInterfaceID As String = "C41AE98B-C635-4AE1-B934-98E709966BEC"
    Friend Const CSortClassID As String = "4AEEB91B-9F47-4128-9C37-92732D29C51C"
    Friend Const CSortInterfaceID As String = "C1B6A805-B87B-460C-A7C3-67C815B5E17D"


    Friend Const CClipBoardClassId As String = "25BB6DF3-FA2D-4C4A-A0E6-AD3C1AE873FF"
    Friend Const CClipBoardInterfaceId As String = "003B5CC2-3FE4-485C-A93E-2F92709B79BB"

    Friend Const CEventProcessingManagerClassId As String = "3D2F930E-4443-4FB7-A3A6-D98B60DF78A8"
    Friend Const CEventProcessingManagerInterfaceId As String = "FFC0C4A4-BE25-4145-BAE9-339C1AEFBFC9"

    ''' <summary>
    ''' Interface GUIDs appear once, with no class ID paired to them here.
    ''' </summary>
    Friend Const IStrategyManager_GUID As String = "F453B76C-FA66-4457-9FEA-3F6E432E5795"

    Friend Const ITradePeriodMgr_GUID As String = "F83D3B5F-16A1-4239-9B78-FC59A9ADD6DF"
    Friend Const ITradePeriodNotify_GUID As String = "96995103-A639-40FA-94C9-023DBE396429"

    ''' <summary>
    ''' frmDataPeriodsAdd gets the same three-part set of class, interface and event IDs as
    ''' CContextMenu, CMenuItem and ctlCmbPC.
    ''' </summary>
    Friend Const frmDataPeriodsAddClassID = "FAA540E6-5C04-499C-82C2-6B7DAEC76550"
    Friend Const frmDataPeriodsAddInterfaceID = "CEE440C6-1A50-44A6-80D0-F85FE587D916"
    Friend Const frmDataPeriodsAddEventID = "5860E9C6-0E7E-47DE-868F-297350877C65"
End Module
