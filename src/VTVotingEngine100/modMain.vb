' Declares shared settings and constants for the voting engine: a trace switch, library and
' manager references, an exit-caching flag, DLL paths, file extensions, identifier prefixes and
' fixed GUID strings. Every member is module-level, so any code in the assembly can read or
' reassign it. Only gtsOptimize and gbCacheExits get values here. The object references start as
' Nothing until some caller assigns them.
Option Strict Off
Option Explicit On

Imports DravoNo

Public Module modVotingEngine

	''' <summary>
	''' The midnight-only Date literal equals the default value of an unassigned Date (1 January of
	''' year 1, 00:00:00), so comparing against it cannot tell "invalid" apart from "never set".
	''' </summary>
	Friend Const DATE_INVALID As Date = #12:00:00 AM#

	''' <summary>
	''' The switch level comes from the application configuration entry named "TraceOptimize". With
	''' no such entry the level is Off, and checks against it report nothing.
	''' </summary>
	Public gtsOptimize As New TraceSwitch("TraceOptimize", "Is optimization information dumped")


	''' <summary>
	''' Declared without New, so this and the library and manager references below stay Nothing
	''' until assigned, and dereferencing one earlier throws a NullReferenceException.
	''' </summary>
	Public goIndiLib As CIndicatorLibBase

	Public goGeneticAlgorithmLib As VTGeneticAlgorithmSolver100.CGeneticAlgorithmLib
	Public goNeuralNetworkLib As VTNeuralNetworkSolver100.CNeuralNetworkLib
	Public goSecurity As CSecurity

	Public goTradePlanManager As DravoNo.ITradePlanManager
	Public goFulcrumManager As DravoNo.IFulcrumManager

	''' <summary>
	''' Starts as True, and any module can change it at run time because it is Public.
	''' </summary>
	Public gbCacheExits As Boolean = True

	Friend Const PROJECT_NAME As String = "Voting Engine"

	Friend Const ASSEMBLY_GUID As String = "274633D7-DD51-46A7-8A2C-9590E2F7E1C4"

	''' <summary>
	''' Each prefix ends in a period, so appending a name directly yields a dotted form such as the
	''' prefix followed by that name.
	''' </summary>
	Friend Const VBAINDICATORID As String = "VBAIndicator."
	Friend Const VBASYSTEMID As String = "VBASystem."
	Friend Const VBASTOPID As String = "VBAStop."
	Friend Const VB6INDICATORID As String = "VB6Indicator."
	Friend Const VB6SYSTEMID As String = "VB6System."
	Friend Const VB6STOPID As String = "VB6Stop."

	''' <summary>
	''' These paths start with a backslash and have no root, so they form a valid path only when
	''' appended to a directory string that lacks a trailing separator.
	''' </summary>
	Friend Const INDIDLL As String = "\Dlls\VTIndicators100.dll"
	Friend Const STOPSDLL As String = "\Dlls\VTStops100.dll"
	Friend Const SYSTEMSSDLL As String = "\Dlls\VTSystems100.dll"
	Friend Const STRATEGYBLOCKSDLL As String = "\Dlls\VTVotingEngine100.dll"
	Friend Const MEASUREMENTSDLL As String = "\Dlls\VTMeasure100.dll"

	''' <summary>
	''' Extensions include their leading period, so they can be compared with or appended to a file
	''' name as they stand.
	''' </summary>
	Friend Const LIBRARY_EXTENSION As String = ".nsl"
	Friend Const STRATEGY_EXTENSION As String = ".ots"
	Friend Const PROFILE_EXTENSION As String = ".otp"

	Friend Const ATR_PERIOD As Integer = 14

	Friend Const MAX_STRATEGY_LEN As Integer = 34

	Friend Const VOTING_ENG_NAMESPACE As String = "VTVotingEngine100"
	Friend Const VOTING_ENG_RES_NAMSPACE As String = "VTVotingEngineResource100"

	'System Management
	Friend Const gsINSLoadSaveGUID As String = "{49BD196A-E455-49EC-85D7-C1697F37E513}"
	''' <summary>
	''' The GUIDs in this group are wrapped in braces, while the identifiers from CSecurityClassId
	''' on are bare, so the two groups are not interchangeable as text.
	''' </summary>
	Friend Const gsOTBaseGUID As String = "{13C50AAE-AB76-4A76-9521-285FE3FC3DB0}"
	Friend Const gsINSPlottableGUID As String = "{0FF82B7A-B591-4B18-8D7D-0C0FEF0B0C71}"

	''' <summary>
	''' Class, interface and, for CSecurity, event identifiers come in sets per type, so each value
	''' must stay distinct from every other one.
	''' </summary>
	Friend Const CSecurityClassId As String = "8658BE6A-B14E-4BCB-BB33-3BBA16BAB748"
	Friend Const CSecurityInterfaceId As String = "F4454731-9411-4FC5-8E7A-5980C652CC09"
	Friend Const CSecurityEventID As String = "44E51794-EC96-4070-BC78-08B669FDB038"
	Friend Const CSecurityDescriptorClassId As String = "22380634-DD93-4198-802C-65F41AB09AF6"
	Friend Const CSecurityDescriptorInterfaceId As String = "1F78D153-C767-4889-9C9E-063D4D7F2FEC"
	Friend Const CDPClassId As String = "1F6F53B6-C07D-4CC8-B320-85F250CAE39E"
	Friend Const CDPInterfaceId As String = "4BA9F75E-98C1-49A0-8C34-F76A429D75A6"
	Friend Const CVotingEngineLibClassId As String = "DFA8748A-9B1F-4204-9201-77BD11CBB96D"
	Friend Const CVotingEngineLibInterfaceId As String = "263426CF-E821-4BD1-92BB-7D248B275820"
	Friend Const CProfileImportClassID As String = "752B5D7A-9C6F-47FB-A918-2CC13D191C4C"
	Friend Const CProfileImportInterfaceID As String = "7608021A-FEFD-4937-B7E7-51E45A4B66BE"
	Friend Const CStrategyManagerClassId As String = "E1F062B4-CEC9-4098-A0FA-415140199AE2"
	Friend Const CStrategyManagerInterfaceId As String = "76003A7B-A3E8-4703-958F-B4C470C836E8"
	Friend Const CTestingClassId As String = "BE57E91E-B3DB-4BE7-B817-867CD17AF9EB"
	Friend Const CTestingInterfaceId As String = "94574722-F46A-499B-AEB1-7BD9F13AFA2E"
	Friend Const CPeriodClassId As String = "84E3F487-4963-41DC-AF78-F1F308D7592C"
	Friend Const CPeriodInterfaceId As String = "0CABA689-E9EB-4C1D-BA7D-603834AEC56C"
	Friend Const frmToDoListClassId As String = "1097CB94-91B5-4819-BE0E-2B48C2529140"
	Friend Const frmToDoListInterfaceId As String = "853AE54C-2149-4EAD-B875-80491671D299"
	Friend Const CSignalWithStops_ClassId As String = "446E2938-1854-4BAB-B9CB-5962B96FCDD2"
	Friend Const CSignalWithStops_InterfaceId As String = "77D70CDD-08B8-430F-BAD7-B5645F21FB4B"
	Friend Const CStopInfoClassId As String = "F67B2D2F-4C58-47C6-ACC1-151C177824CB"
	Friend Const CStopInfoInterfaceId As String = "090B17F8-50FE-437B-B8FE-6F0AE28B72C2"
	Friend Const CTradeScopeMgrClassId As String = "B81E01B4-CE00-4847-BEF3-B42A0BC2C4C6"
	Friend Const CTradeScopeMgrInterfaceId As String = "666243D0-1A91-438F-B2A6-43B8950A127A"

End Module
