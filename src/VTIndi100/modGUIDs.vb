''' <summary>
''' Holds string constants in GUID text form, mostly in ClassId and InterfaceId pairs, each pair
''' under a comment naming a class. The security class has a third, event identifier. Nothing in
''' this module computes or reads them. Being Friend, they are visible only to code in this same
''' assembly.
''' </summary>
Module modGUIDs

    ''' <summary>
    ''' Unlike every pair below, this first pair has no heading comment naming a source class; its
    ''' constant names alone identify it.
    ''' </summary>
    Friend Const CNSIndicatorMainClassId = "A710FBA1-0A92-44AB-9D79-02A0E0055988"
    Friend Const CNSIndicatorMainInterfaceId = "232DD187-22B5-495E-921A-030F2FDBCA8E"

    'IndicatorLib (CIndicatorLib.cls)
    Friend Const CIndicatorLibClassId = "3BD9C857-D5CF-408E-BB2D-EB9D1EC2141E"
    ''' <summary>
    ''' Every value here differs from every other. Copying an existing value when adding a pair
    ''' would give two names the same identifier.
    ''' </summary>
    Friend Const CIndicatorLibInterfaceId = "6DFDF6FD-A559-4F08-B7A0-62CE5DFE1C98"

    'DPCOTData (CDPSCOTData.cls)
    Friend Const CCalc_DPCOTDataClassId = "224943CD-2A6E-4E2D-AFC4-6EC52E4C79BD"
    Friend Const CCalc_DPCOTDataInterfaceId = "1808E7A0-5B60-478C-8BE0-224C909F7A9F"

    'DPMedian (CDPMedian.cls)
    Friend Const CCalc_DPMedianClassId = "37ADB910-6899-4AE5-87C2-9F5F8A7BCACE"
    Friend Const CCalc_DPMedianInterfaceId = "74B9A903-FCAD-4B77-B076-C6A9BD768C07"

    'DPSWLevels (CDPSPSWLevels.cls)
    Friend Const CCalc_DPSWLevelsClassId = "3D469A52-BDFF-47FE-8E25-9989ADFD8B67"
    Friend Const CCalc_DPSWLevelsInterfaceId = "C9D2C912-4CD7-4131-B5F2-D04E9A837A52"

    'DPTrendLines (CDPSTrendLines.cls)
    Friend Const CCalc_DPTrendLinesClassId = "1A080BD9-303B-421D-B99A-E706F7CD97A9"
    Friend Const CCalc_DPTrendLinesInterfaceId = "60C5559C-9894-414A-B457-81AE6F12D995"

    'DPVolatility (CDPSCVolatility.cls)
    Friend Const CCalc_DPVolatilityClassId = "7183584D-A7C5-43F9-9055-F0F8EA2C7F63"
    Friend Const CCalc_DPVolatilityInterfaceId = "B2B053DA-4D9E-4BBE-A4E2-9236CB0E639B"

    'DPZigZags (CDPSZigZags.cls)
    Friend Const CCalc_DPZigZagsClassId = "9E63FC66-1627-48B0-879E-84401FE5DD0F"
    Friend Const CCalc_DPZigZagsInterfaceId = "F6B95D7D-1F39-4329-AA92-237EDEE27C9D"

    'EquityCurve (CNSEquityCurveCalc.cls)
    Friend Const CCalc_EquityCurveClassId = "F243EDA8-4F99-42AA-9FBA-54A48EB32F41"
    Friend Const CCalc_EquityCurveInterfaceId = "F53CA455-D6AA-441F-970F-225E5734A99D"

    'OptionPLCurves (CNSOptionPLCurvesCalc.cls)
    Friend Const CCalc_OptionPLCurvesClassId = "4FD64C99-EEE3-413A-B5C8-BF046BB1E95E"
    Friend Const CCalc_OptionPLCurvesInterfaceId = "A53D1692-EE49-4E1E-B123-E4DF827C284D"

    'SeasonalityModule (CNSSeasonalityModule.cls)
    Friend Const CCalc_SeasonalityModuleClassId = "F0C43B50-FF0A-42CB-AB6B-ABAFAF2D2152"
    Friend Const CCalc_SeasonalityModuleInterfaceId = "0F1C008E-5472-4396-8C89-2E19F5062AC6"

    'SimpleMovingAverage (CNSSimpleMovAvgCalc.cls)
    Friend Const CCalc_SimpleMovAvgClassId = "74954829-FD09-426A-BC72-2E2FD3880AF1"
    Friend Const CCalc_SimpleMovAvgInterfaceId = "5862E6DD-0101-4DED-B06B-628AEA658417"

    'Studies ----

    'Point & Figure (CINPointAndFigure.cls)
    Friend Const CCalc_PointAndFigureClassId = "93E63AB5-2EF5-4EFE-A939-857C6E0CD18A"
    ''' <summary>
    ''' The Studies heading above only groups the pairs that follow; it changes nothing about the
    ''' constants themselves.
    ''' </summary>
    Friend Const CCalc_PointAndFigureInterfaceId = "338FEAC0-9499-45D6-9787-C7F0B54813C1"

    'Wilder's Pivot Points (CINWildersPivotPoints.cls)
    Friend Const CCalc_WildersPivotsClassId = "56107A35-6198-40C7-9668-52B29339F7BD"
    Friend Const CCalc_WildersPivotsInterfaceId = "94C4E514-5B68-44DE-AA2D-6BC31BF089E1"

    'Dynamic Target (CINDynamicTarget.cls)
    Friend Const CCalc_DynamicTargetClassId = "3BCEFEB3-9DDF-46FA-9C2E-163462AE9E90"
    Friend Const CCalc_DynamicTargetInterfaceId = "D6082A68-79A8-4631-87E4-021C3034FF5F"

    'Security (CSecurity.cls)
    Friend Const CSecurityClassId = "80B80555-505D-440D-A438-2B0DD3DA4EB5"
    Friend Const CSecurityInterfaceId = "63EC4F62-8D41-4F92-BA0C-297B4441CF1B"
    ''' <summary>
    ''' The security class is the only one with three identifiers, so changing its identity here
    ''' touches three constants rather than two.
    ''' </summary>
    Friend Const CSecurityEventID = "0A35F3A7-1329-4FF0-B4E9-B956666D210E"

End Module
