Imports System.Runtime.InteropServices

''' <summary>A data import/export format (NSData, CSV …) the program loads and saves through.</summary>
<Guid(INSLoadSaveGUID)> _
Public Interface INSLoadSave

    ''' <summary>Whether the format's data of the symbol type is installed (with bCheckData: and holds data).</summary>
    Function IsInstalled(ByVal nSymbolType As enuSymbolType, ByVal bCheckData As Boolean) As Boolean

End Interface
