''' <summary>The program's message box form.</summary>
<Microsoft.VisualBasic.ComClass(frmMsgBoxClassID, frmMsgBoxInterfaceID, frmMsgBoxEventID)> _
Public Class frmMsgBox
    Inherits frmBase
End Class
