''' <summary>
''' Holds the GUID strings that identify this assembly and its graph and drawing types, as Friend
''' constants that only code inside the assembly can reference. Apart from ASSEMBLY_GUID, the values
''' come in pairs: one class id and one interface id per type, named after the type with a ClassId
''' or InterfaceId suffix. No code runs here. The module is only a table read by name at compile
''' time, so each constant's value is inlined wherever it is used.
''' </summary>
Friend Module modGUIDs
  ''' <summary>
  ''' Identifies the assembly as a whole, separate from every per-type pair below.
  ''' </summary>
  Friend Const ASSEMBLY_GUID = "85A212FF-B41B-48D4-94D2-0801DFD067AA"

  ''' <summary>
  ''' No As clause is given, so each constant takes the type of its literal, which is String and not
  ''' System.Guid; a caller that needs a Guid has to parse the text.
  ''' </summary>
  Friend Const CDrawAlertClassId = "D18F0164-47FA-4960-B55E-43983635AF4E"
  Friend Const CDrawAlertInterfaceId = "C27FB9B1-D3C6-4A1D-99AD-01F995CF405F"

  Friend Const CDrawEightsClassId = "FCA219C1-EA5D-40F5-B85D-0CCF6B9EADAF"
  Friend Const CDrawEightsInterfaceId = "F112FCC0-05F5-438C-98F1-4C00B309A6F6"

  Friend Const CDrawEquityCurveClassId = "134EE1BD-6AE8-4BA7-A9A1-9C6F3479A6F9"
  Friend Const CDrawEquityCurveInterfaceId = "E74320FF-7A54-4DD5-88E4-1EFCF9E6286A"

  Friend Const CDrawFulcrumClassId = "39E19EF1-1A95-4A29-80E3-DE339A3D58AD"
  Friend Const CDrawFulcrumInterfaceId = "8814B3FD-25D6-473A-B250-6CCCE6963525"

  Friend Const CDrawRewardRiskClassId = "EFC41758-335B-4022-AE17-610E9F076A3A"
  Friend Const CDrawRewardRiskInterfaceId = "9610E983-ADD5-42B9-AC88-1D615E05BDB7"

  Friend Const CDrawSignalClassId = "A3019088-34F7-4548-B4D0-1A5BB17814DB"
  Friend Const CDrawSignalInterfaceId = "145DB1E1-A184-44F6-83FE-F7E6C49469C8"

  Friend Const CDrawTrendlineClassId = "1C6BBC78-5D25-4AAA-9FC4-68D5C3F6315E"
  Friend Const CDrawTrendlineInterfaceId = "B7F8F60A-21C1-4BFE-868E-AAD2B387DF3C"

  Friend Const COTGraphsLibClassId = "B5E37A18-69F7-4F50-90B1-4E1513337801"
  Friend Const COTGraphsLibInterfaceId = "91363FB7-0213-4549-8B2B-82416EF04A1D"

  Friend Const CSystemPlotClassId = "76DC4919-B6FE-453C-B630-A8BCF466CB10"
  Friend Const CSystemPlotInterfaceId = "A5B2F11E-B2FE-4BB6-87CE-73F94CCA4A19"

  ''' <summary>
  ''' CSystemPlotObj has its own pair, distinct from CSystemPlot above, and every value in the
  ''' module differs from the others, so adding a type means adding a new pair rather than reusing
  ''' one.
  ''' </summary>
  Friend Const CSystemPlotObjClassId = "D13D170E-A053-43BE-B49F-63DA7D583354"
  Friend Const CSystemPlotObjInterfaceId = "767532F3-65A4-4C72-AD9F-94C33283A3BA"

  'Stage 2 GUIDS
  Friend Const CDrawOutsideRangeClassID = "174B5052-6663-4A04-AE9C-55BA1F862493"
  Friend Const CDrawOutsideRangeInterfaceID = "C1A85CF2-E4BA-43E4-B337-BD57F74478B1"
  Friend Const CDrawTargetClassID = "AEEF44A0-AAA1-4E78-BE13-DF69E7468B35"
  Friend Const CDrawTargetInterfaceID = "A88E06F5-9A4B-490E-AA19-5E68CE6FD771"

  '	Drawing Tool Guids
  Friend Const CDrawRectangleClassID = "B410A295-E91A-45AD-B497-60C0CB69770E"
  ''' <summary>
  ''' The drawing tools list the class id before the interface id, as the earlier types do, but with
  ''' no blank line between pairs.
  ''' </summary>
  Friend Const CDrawRectangleInterfaceID = "75A7039E-8220-4014-8822-E0E8AA78D2CE"
  Friend Const CDrawArrowClassId = "85AAD079-29E1-452E-A58A-1429CFDF66DA"
  Friend Const CDrawArrowInterfaceId = "5ADD1786-F2CE-419C-B5E8-AAC2DDCAF00B"
  Friend Const CDrawCycleLinesClassID = "C55ADD5F-EE51-4C01-834F-0C5D64790022"
  Friend Const CDrawCycleLinesInterfaceId = "F027C043-3EE0-4D5E-ABC2-09DE84D1651E"
  Friend Const CDrawEllipseClassID = "337ACD31-2C71-4022-9D03-2D0899C5D037"
  Friend Const CDrawEllipseInterfaceID = "0C7979BD-8223-4C94-AE6A-E71BE7474246"
  Friend Const CDrawFibonacciArcClassID = "8FED7A2D-BB55-4B22-9CDF-A7AE12D08629"
  Friend Const CDrawFibonacciArcInterfaceID = "1DE86CB1-F526-43AC-B013-EDE77967F250"
  ''' <summary>
  ''' The suffix casing varies (ClassiD, ClassID, ClassId), but Visual Basic names are
  ''' case-insensitive, so any spelling reaches the same constant, and a new name that differs only
  ''' in case would clash with it.
  ''' </summary>
  Friend Const CDrawFibonacciExtClassiD = "EFE3082B-0727-47AA-828D-2B48E38C40DF"
  Friend Const CDrawFibonacciExtInterfaceID = "572A819A-471D-4B85-9F8B-7E477D083D59"
  Friend Const CDrawGannFanClassId = "B00FE3E6-F205-43E9-A76E-0680F93B534C"
  Friend Const CDrawGannFanInterfaceId = "EB7DC6A1-2BF8-414B-BD65-1E58EF0C5ABD"
  Friend Const CDrawParallelLinesClassID = "79551C04-B633-48F9-9FCA-06F98CA3B7D1"
  Friend Const CDrawParallelLinesInterfaceID = "AEDC58BB-4610-4684-9CCE-6FC107A45788"
  Friend Const CDrawPitchforkClassId = "28637D99-4E4B-44BD-809C-C3F48CECF91C"
  Friend Const CDrawPitchforkInterfaceId = "6100E561-CFDF-4F01-8109-18483D071743"
  Friend Const CDrawRegressChannelClassID = "03B84CC4-E356-4098-85E0-4715B4B22044"
  Friend Const CDrawRegressChannelInterfaceID = "2B426249-E900-430C-B423-38201C0A7E79"
  Friend Const CDrawStrategyFinderCurveClassId = "9CB07C9F-2FCD-41D2-BD78-82271C727E61"
  Friend Const CDrawStrategyFinderCurveInterfaceId = "CF8B3ABB-0F5E-4975-99FC-0AD1F07DCC53"
  Friend Const CDrawTironeLevelsClassID = "ED2B774F-5F57-40B3-A053-165502322E01"
  Friend Const CDrawTironeLevelsInterfaceID = "0A3075AF-5B23-4DF7-B107-5B33F2224DE6"
  Friend Const CDrawVLineClassID = "D4996668-34D2-4987-AD7B-3055E8E4E668"
  Friend Const CDrawVLineInterfaceID = "60658A0C-5A80-4BBE-9685-CA910B0264A4"
  Friend Const CDrawSineWaveClassID = "27E02A02-4644-4F4D-B656-66113BBCFD87"
  Friend Const CDrawSineWaveInterfaceID = "F19C60D8-B405-4E97-85F6-93240C31DBFB"

End Module
