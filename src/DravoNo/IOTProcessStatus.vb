Imports System.Runtime.InteropServices

''' <summary>
''' A writable text and a writable cancelable flag for a process.
''' </summary>
<Guid(IOTProcessStatusGUID)> _
Public Interface IOTProcessStatus
    Property ProcessMajor() As String
    Property ProcessIsCancelable() As Boolean
End Interface
