' Holds one GUID string as a Friend constant, visible only inside this assembly.
Option Explicit On

Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "8CBAB701-118C-49E5-8D38-C35B49E803AC"
End Module
