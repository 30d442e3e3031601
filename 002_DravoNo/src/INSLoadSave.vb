Imports System.Runtime.InteropServices

''' <summary>A data import/export format (NSData, CSV …) the program loads and saves through.</summary>
<Guid(INSLoadSaveGUID)> _
Public Interface INSLoadSave

    ReadOnly Property IsInstalled() As Boolean

End Interface
