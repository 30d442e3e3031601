''' <summary>
''' Holds the fixed identifier strings for each measure type in one assembly-wide place, plus one
''' shared setting. There are 25 measure names, and each has a pair of constants: one class id and
''' one interface id. Because the module is Friend-visible, any code in the assembly can read these
''' values without qualification. No code here changes them at run time.
''' </summary>
Module modGUIDs

#Region "Measure GUIDs"

    ''' <summary>
    ''' Each value is a bare 36-character GUID string, with hyphens and without braces, and every
    ''' constant is a compile-time literal. Any change here changes the identity that code built on
    ''' these constants presents, so an edited value should stay in the same form. Adding a measure
    ''' means adding both its ClassId and its InterfaceId constant.
    ''' </summary>
    Friend Const CMeasureAccelerationClassId = "1342A5C4-D00C-422E-98A3-B0CF857E790D"
    Friend Const CMeasureAccelerationInterfaceId = "43A51246-A69B-417B-A792-C88455A7BCE2"
    Friend Const CMeasureDirectionLTClassId = "9F2B3F75-45F7-41BB-8E55-1DF3CFEAE4AE"
    Friend Const CMeasureDirectionLTInterfaceId = "14096F46-D038-483F-852A-17043C38E379"
    Friend Const CMeasureDirectionMTClassId = "3672FC9D-587D-49FB-9E95-595517C209FB"
    Friend Const CMeasureDirectionMTInterfaceId = "0E0A0069-C07D-4DBA-A177-AA34B0483D23"
    Friend Const CMeasureDirectionSTClassId = "6F5A4CCE-05A1-4D7C-9BF5-D6A9F94036E1"
    Friend Const CMeasureDirectionSTInterfaceId = "CAEAC97F-A42D-4E42-8299-58F1315ABFCB"
    Friend Const CMeasureLibClassId = "11BBD637-8FCD-429A-A681-82AE3895AE2A"
    Friend Const CMeasureLibInterfaceId = "CD6269A8-EE15-4F0A-806F-3EADD5211CD0"
    Friend Const CMeasureNetPercentBarClassId = "748D45D5-987F-4CC0-9911-CA968A227715"
    Friend Const CMeasureNetPercentBarInterfaceId = "0F8AF0B2-59D0-4A11-A65C-4C2E8E23BC69"
    Friend Const CMeasureNetPercentClassId = "B6DE2C6F-4E18-42BF-81AD-A512883FD347"
    Friend Const CMeasureNetPercentInterfaceId = "B7462E32-259F-4E2D-97B1-A05AD29B16E3"
    Friend Const CMeasureNetPercentSessionClassId = "CEE41634-E1E5-42D0-B4A0-5CC174CC053D"
    Friend Const CMeasureNetPercentSessionInterfaceId = "D66AA5DD-B41D-42FC-A546-5516F0460CF6"
    Friend Const CMeasureReversalLTClassId = "DB3D8FC2-054C-4EC9-9C27-D85580222336"
    Friend Const CMeasureReversalLTInterfaceId = "9C5E091A-9F70-4246-B1D2-64CA0FAE4CAF"
    Friend Const CMeasureReversalMTClassId = "1A950956-E92E-44BE-8D47-104493E7B53B"
    Friend Const CMeasureReversalMTInterfaceId = "54FB4B37-8963-45BF-85E0-C544C7D1F3C1"
    Friend Const CMeasureReversalSTClassId = "FBAAF78E-7BB8-4B0A-80B5-2832C7DC857C"
    Friend Const CMeasureReversalSTInterfaceId = "E66D5214-21BD-407C-9E44-F3F8A6EA131D"
    Friend Const CMeasureTrendLTClassId = "9780AAA2-ED35-42C9-8D88-FC3C80822D02"
    Friend Const CMeasureTrendLTInterfaceId = "7DE8FF40-B06A-4AFC-ADE1-D524707EF2C1"
    Friend Const CMeasureTrendMTClassId = "B8568C12-C27D-4693-8B2C-20C1D73E8F5C"
    Friend Const CMeasureTrendMTInterfaceId = "DFD9AE92-6534-4B41-93A1-38EEDBB70273"
    Friend Const CMeasureTrendSTClassId = "C3B8C830-B193-445E-9B37-F3904EBF1F04"
    Friend Const CMeasureTrendSTInterfaceId = "CFAACE03-43F4-4B29-8CE7-5266342010BB"
    Friend Const CMeasureVelocityClassId = "00D33B99-E298-4EC6-B549-9076ABC5904B"
    Friend Const CMeasureVelocityInterfaceId = "B1F3D825-2CE2-4DA5-B7D9-36292AAEA931"
    Friend Const CMeasureVolatilityBreakClassId = "EC6D6C3C-02C6-4ECF-8E8C-715C21514488"
    Friend Const CMeasureVolatilityBreakInterfaceId = "C4E15D99-28B3-4D6F-B395-4F59DE1D846A"
    Friend Const CMeasureVolumeChangeClassId = "5FC44F86-9F9F-4C91-8A44-9EF9913B3A15"
    Friend Const CMeasureVolumeChangeInterfaceId = "C0DC82A4-82F7-4EAF-9AC1-D8CEB89A4C5D"
    ''' <summary>
    ''' From here some constants end in "InterfaceID" rather than "InterfaceId". Visual Basic
    ''' ignores case in identifiers, so callers may spell either form. A new name that differs from
    ''' an existing one only by case would be a duplicate declaration.
    ''' </summary>
    Friend Const CMeasureTrendClassId = "CA5E5113-93DD-4CDE-A4AC-395C417D2B3D"
    Friend Const CMeasureTrendInterfaceID = "D8001B92-28F6-4FAF-A4B9-3AE7FC9C19D4"
    Friend Const CMeasureRelativeMomentumClassId = "8E3D5271-CAFA-470D-B11B-6FC668692A67"
    Friend Const CMeasureRelativeMomentumInterfaceID = "3BBB7A29-0627-43F6-89B1-792961DD01F9"
    Friend Const CMeasureMoneyFlowClassId = "B27BF934-40A8-4FBD-A546-08F97C902666"
    Friend Const CMeasureMoneyFlowInterfaceID = "5C9DFC01-09EB-4DD0-9A20-19F72FF70D0C"
    ''' <summary>
    ''' These three pairs follow the same ST, MT and LT suffix pattern used by the Direction,
    ''' Reversal and Trend pairs above.
    ''' </summary>
    Friend Const CMeasureRMSTClassId = "4B1AD705-7C65-4B9B-997D-47966E09502F"
    Friend Const CMeasureRMSTInterfaceID = "FBAF41B7-A1EA-4ABD-8D06-5493DDAEB1B9"
    Friend Const CMeasureRMMTClassId = "08605143-206B-484A-980C-21C961966C8F"
    Friend Const CMeasureRMMTInterfaceID = "B2FA0B9E-35BD-4E74-8ED1-7BDD3DBDD040"
    Friend Const CMeasureRMLTClassId = "D310EBB5-5BF1-4DCA-80F7-456D7C78699B"
    Friend Const CMeasureRMLTInterfaceID = "054A5F7A-F42F-47E4-A460-6F07794DBC63"
    Friend Const CMeasureAvgVolumeClassId = "47226217-2036-4187-A7CD-BFC41B44F308"
    Friend Const CMeasureAvgVolumeInterfaceId = "79AACF1E-4F01-48FC-96CD-2AE86ABAC23D"
    Friend Const CMeasureAvgVolumePriceClassId = "2161E002-DBFF-4385-BB4A-5CBF7C0E2461"
    Friend Const CMeasureAvgVolumePriceInterfaceId = "9FF753D7-8672-442D-A718-E3465A223EAA"

#End Region

    ''' <summary>
    ''' Unlike the Const values above, this is a mutable module-level field starting at 1. Any code
    ''' in the assembly can reassign it, and every reader sees the latest value.
    ''' </summary>
    Friend BARS_BACK As Integer = 1

End Module
