' Declares a callback contract with a fixed GUID for COM interop: listeners are told when VBA
' scripts are deleted or changed and when delegates are updated, and expose a name, a settable
' unique ID and a priority.
#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("9D69FA0F-5A4E-4BAB-8526-3B99677BC1E2")> _
Public Interface IOTVBAScriptNotify

	ReadOnly Property VBAScriptNotifyName() As String
	Property VBAScriptNotifyUniqueID() As Integer
	ReadOnly Property VBAScriptNotifyPriority() As enumNotifyPriority

	Sub VBAScriptDeleted(ByVal nType As enumVBAScriptType, ByVal sProgID As String)
	''' <summary>
	''' The type and ProgID arrays are parallel, so index i of anType and asProgID describe the same
	''' changed script.
	''' </summary>
	Sub VBAScriptChanged(ByRef anType() As enumVBAScriptType, ByRef asProgID() As String)
	Sub VBAScriptChangedFinalCall()
	Sub DelegatesUpdated(ByVal nType As enuVBACompileProject)
End Interface

#End Region ' Interface Definitions
