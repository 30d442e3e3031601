''' <summary>
''' Gives the class a fixed COM GUID; the class has no members.
''' </summary>
<System.Runtime.InteropServices.Guid(CPNFBox_GUID)> _
Public Class CPNFBox
End Class
