' Shared declarations for the pattern engine: names for the pattern collections, project-wide
' globals for a pattern manager, a sorted pattern list and a security object, and fixed GUID
' strings. As module members they are reachable without qualification, and the object globals hold
' Nothing until some code assigns them.
Option Strict Off
Option Explicit On
Imports DravoNo.NameSpaceRedirects
Public Module modMain

	' Name spaces for the various pattern collections
	Friend Const PATTERNS_NAMESPACE As String = "VTPatterns100"
	Friend Const PATTERNS3_NAMESPACE As String = "VTPatternsThree100"
	Friend Const PATTERNS4_NAMESPACE As String = "VTPatternsFour100"
	Friend Const CUSTOM_PATTERNS As String = "CustomPatterns"

	' Global pattern manger object that's used throughout the app.
	Public goPatternMgr As CPatternManager

	' Global list of patterns
	Friend gcolPatterns As SortedList

	''' <summary>
	''' Friend scope keeps this visible only inside this assembly, unlike the Public goPatternMgr.
	''' </summary>
	Friend goSecurity As CSecurity


	''' <summary>
	''' GUIDs are kept as brace-less strings, grouped by name into class and interface ID pairs.
	''' </summary>
	Friend Const CActivePatternClassID As String = "D952C667-067C-445D-AE3D-E0BBF870DCB3"
	Friend Const CActivePatternInterfaceID As String = "1021F761-FD2F-4AB8-BDF5-9D38A471253B"

	Friend Const CPatternEngineLibClassId As String = "25A03586-43E2-4F64-8D10-98CEA1C1C8DF"
	Friend Const CPatternEngineLibInterfaceId As String = "B1310E38-A3BF-42C2-8E68-0254BF1682DB"
	Friend Const CPatternManagerClassId As String = "E111A5FC-80F3-418B-86A1-24DD4BEF4024"
	Friend Const CPatternManagerInterfaceId As String = "ACCE81C2-2DDA-4F3D-B301-9545F62CD24F"
	Friend Const CPatternToolClassId As String = "36F37894-BDE7-4F3F-A81A-FE8F11B84CD7"
	Friend Const CPatternToolInterfaceId As String = "B49462AB-5E54-4EDD-AF0C-23E40C5984EE"
	Friend Const CPatternInfoClassId As String = "77390909-0F7A-4B43-B7CA-250D82E25160"
	Friend Const CPatternInfoInterfaceId As String = "C9DEE675-F06F-4D04-B6CF-356009832F78"

	Friend Const CSecurityClassID As String = "7BFFBF5C-E892-4300-AF6B-128877E46F7B"
	Friend Const CSecurityInterfaceId As String = "CEDC9403-3151-4E66-B4B1-AEA0755D5D67"
	''' <summary>
	''' CSecurity has a third GUID beyond its class and interface pair.
	''' </summary>
	Friend Const CSecurityEventID As String = "B48754A6-89F2-4C2C-B6BD-A5C7813F8EB6"

	Friend Const CTestingClassId As String = "F26ADED6-5776-419D-9385-A50F886A8793"
	Friend Const CTestingInterfaceId As String = "CFCCA677-64C8-4AE4-945A-E4803625D9B7"


	''' <summary>
	''' This GUID has no interface counterpart.
	''' </summary>
	Friend Const ListItem_GUID As String = "D9A1468C-4BDE-405A-AB54-1C82603DF732"

End Module
