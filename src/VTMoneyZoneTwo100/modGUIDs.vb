Option Strict Off
Option Explicit On

''' <summary>
''' Give each project its own ASSEMBLY_GUID; a copied value makes two libraries share one GUID.
''' </summary>
Module modGUIDs
    '=========================================================================
    ' GUIDs defined in this file will be unique for each separate project.
    '=========================================================================

    'Assembly GUID -- determines GUID for library
    Friend Const ASSEMBLY_GUID As String = "0C74D9E9-CE0D-45A6-8BD1-E520A83ED6D5"

End Module
