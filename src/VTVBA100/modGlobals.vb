''' <summary>
''' Shared state: the IDE object, the application window handle and table/library name constants.
''' </summary>
Public Module modGlobals
    Public goIDE As CIDE
    Friend gnAppWindow As System.IntPtr
    Friend Const INI_TABLE As String = "INI"
    Friend Const LIBRARY_NAME As String = "Criteria Library"
    Public Const OPTIONSTRICT As Boolean = False
End Module
