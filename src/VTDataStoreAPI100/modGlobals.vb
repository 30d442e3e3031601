''' <summary>
''' Shares one CDataStoreAPI reference, Nothing until code assigns it.
''' </summary>
Public Module modGlobals
    Public goDataStore As CDataStoreAPI
End Module
