''' <summary>
''' Holds two fixed GUID strings as constants visible throughout this assembly.
''' </summary>
Friend Module modGUIDs

	Friend Const CUtilityClassId As String = "9CB29062-9895-4036-961C-F8D5F89FDE5A"
	Friend Const CUtilityInterfaceId As String = "E206E6CB-D1AB-4A26-8F3C-1E56DC39725F"

End Module
