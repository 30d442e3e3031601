Namespace api
    ''' <summary>
    ''' Client of the data-store engine process (ENGINE_PROCESS_NAME) held in modGlobals.goDataStore.
    ''' No caller in the repository uses a member of it yet.
    ''' </summary>
    Public Class CDataStoreAPI
    End Class
End Namespace
