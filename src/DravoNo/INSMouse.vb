Imports System.Runtime.InteropServices

<Guid(INSMouseGUID)> _
Public Interface INSMouse
    ''' <summary>Shows the busy cursor.</summary>
    Sub Busy()
    ''' <summary>Shows the default cursor again.</summary>
    Sub Done()
    Property Dragging() As Boolean
End Interface
