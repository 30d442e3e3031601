''' <summary>
''' Holds the assembly's GUID as a constant string.
''' </summary>
Module modGUIDs

  Friend Const ASSEMBLY_GUID As String = "9E06A593-089A-47B1-B928-225C1914AC08"

End Module
