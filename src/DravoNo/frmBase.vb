''' <summary>
''' The base of the program's forms: when the form loads it sets up its program-made controls
''' (InitializeNSComponents) and then translates its captions (TranslateForm).
''' </summary>
<Microsoft.VisualBasic.ComClass(frmBaseClassID, frmBaseInterfaceID, frmBaseEventID)> _
Public Class frmBase
    Inherits System.Windows.Forms.Form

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
