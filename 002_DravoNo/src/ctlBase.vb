''' <summary>
''' The base of the program's user controls: when the control loads it sets up its program-made
''' controls (InitializeNSComponents) and then translates its captions (TranslateForm).
''' </summary>
<System.Runtime.InteropServices.Guid(ctlBase_GUID)> _
Public Class ctlBase
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        InitializeNSComponents()
        TranslateForm()
        MyBase.OnLoad(e)
    End Sub

    Protected Overridable Sub InitializeNSComponents()
    End Sub

    Protected Overridable Sub TranslateForm()
    End Sub

End Class
