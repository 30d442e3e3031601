''' <summary>
''' Holds the assembly's fixed GUID string as a Friend constant, visible only within this project.
''' </summary>
Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "32CBD2DF-7BD7-4D98-AECE-3D690C0D96F8"
End Module
