' Declares the callbacks a control makes on the host it was given through IVTControls.Advise:
' tooltip display, clicks, clock clicks with modifier state, and drag starts.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo

<Guid(modGUIDs.IVTControlsClient_GUID)> Public Interface IVTControlsClient
    Sub ShowToolTip(ByVal sToolTipText As String, ByVal fX As Single, ByVal fY As Single)
    Sub HideToolTip(ByVal oControl As IVTControls)
    Sub SetClickedClock(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal sName As String, ByVal bAlertActive As Boolean, ByVal bAlertsEnabled As Boolean, ByVal bAlertsVisible As Boolean, ByVal bShowChart As Boolean)
    Sub Click(ByVal sName As String)
    Sub Slience(ByVal sName As String)
    Sub DragDropStart(ByVal sName As String)
End Interface
