''' <summary>
''' Gives this class a fixed COM GUID; it declares no members.
''' </summary>
<System.Runtime.InteropServices.Guid(CPNFColumn_GUID)> _
Public Class CPNFColumn
End Class
