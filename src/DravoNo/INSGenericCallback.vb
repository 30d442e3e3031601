' Declares a one-method callback that receives an Integer identifier.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("26ACBAE6-46AC-4E63-A4C3-F11E37FD21CC")> _
Public Interface INSGenericCallback
    Sub MyCallback(ByVal nID As Integer)
End Interface
