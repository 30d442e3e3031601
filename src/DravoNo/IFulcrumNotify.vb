' Declares a COM-visible callback: an implementer supplies a Name and receives FulcrumFired with
' the IFulcrum instance concerned.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("EE54E254-95F4-4A86-864C-945EFBE3A5D1")> _
Public Interface IFulcrumNotify
    ReadOnly Property Name() As String
    '''''''''''''''''''''''''''''''''''''''''''' 
    ' Sub:      FulcrumFired
    '
    ' Purpose:  Fulcrum Fired
    '''''''''''''''''''''''''''''''''''''''''''
    Sub FulcrumFired(ByVal oFulcrum As IFulcrum)

End Interface
