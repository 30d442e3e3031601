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

    ''' <summary>
    ''' Puts this control where the placeholder label lbl stands in its parent (bounds, anchoring,
    ''' tab order) and hides the label: forms lay out program-made controls with such labels.
    ''' </summary>
    Public Sub SetControlSize(ByVal lbl As System.Windows.Forms.Label)
        SetControlSize(Me, lbl)
    End Sub

    ''' <summary>Puts ctl where the placeholder label lbl stands in its parent and hides the label.</summary>
    Public Shared Sub SetControlSize(ByVal ctl As System.Windows.Forms.Control, ByVal lbl As System.Windows.Forms.Label)
        ctl.Bounds = lbl.Bounds
        ctl.Anchor = lbl.Anchor
        ctl.TabIndex = lbl.TabIndex
        If lbl.Parent IsNot Nothing AndAlso ctl.Parent IsNot lbl.Parent Then lbl.Parent.Controls.Add(ctl)
        lbl.Visible = False
    End Sub

End Class
