''' <summary>
''' Edits the option finder's settings (the target, the filters, the risk and the curve labels):
''' a copy of them is shown, and GetValues writes the edited values back.
''' </summary>
Friend Class frmOptionFinderSettings
    Inherits DravoNo.frmBase

    Friend WithEvents grdSettings As PropertyGrid
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    Private moSettings As IOptionFinderSettings
    Private mbFromFinder As Boolean

    Public Sub New()
        grdSettings = New PropertyGrid
        cmdOK = New Button
        cmdCancel = New Button
        grdSettings.SetBounds(8, 8, 384, 380)
        grdSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        grdSettings.ToolbarVisible = False
        cmdOK.SetBounds(236, 396, 75, 25)
        cmdCancel.SetBounds(317, 396, 75, 25)
        cmdOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {grdSettings, cmdOK, cmdCancel})
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(400, 429)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Option Finder Settings")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>bFromFinder: opened from the option finder (the settings it runs with), else from a template's plan.</summary>
    Friend Sub Initialize(ByVal bFromFinder As Boolean)
        mbFromFinder = bFromFinder
        Me.Text = If(bFromFinder, TL("Option Finder Settings"), TL("Trade Plan Option Finder Settings"))
    End Sub

    Friend Sub SetValues(ByVal oSettings As IOptionFinderSettings)
        moSettings = If(oSettings Is Nothing, New COptionFinderSettings, oSettings.Clone())
        grdSettings.SelectedObject = moSettings
    End Sub

    ''' <summary>Writes every edited setting into oSettings.</summary>
    Friend Sub GetValues(ByVal oSettings As IOptionFinderSettings)
        If oSettings Is Nothing OrElse moSettings Is Nothing Then Exit Sub
        For Each oProperty As System.Reflection.PropertyInfo In GetType(IOptionFinderSettings).GetProperties()
            If oProperty.CanRead AndAlso oProperty.CanWrite AndAlso oProperty.GetIndexParameters().Length = 0 Then
                oProperty.SetValue(oSettings, oProperty.GetValue(moSettings, Nothing), Nothing)
            End If
        Next
    End Sub

End Class
