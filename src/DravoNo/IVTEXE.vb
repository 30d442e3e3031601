Imports System.Runtime.InteropServices

<Guid(IVTEXE_GUID)> _
Public Interface IVTEXE
    ''' <summary>The program itself.</summary>
End Interface
