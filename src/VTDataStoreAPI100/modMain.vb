''' <summary>
''' Defines constant project names, a namespace string and the engine executable's file name.
''' </summary>
Module modMain
    Public Const PROJECT_NAME As String = "DataStore"
    Public Const PROJECT_NAME_SHORT As String = "DataStore"
    Public Const PROJECT_NAMESPACE As String = "VTDataStore100"
    Public Const ENGINE_PROCESS_NAME As String = "VTDataStoreEngine30.EXE"
End Module
