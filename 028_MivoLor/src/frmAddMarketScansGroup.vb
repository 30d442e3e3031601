''' <summary>Add Market Scans Group: the market scan whose symbols make the group.</summary>
<ComClass(frmAddMarketScansGroupClassID, frmAddMarketScansGroupInterfaceID, frmAddMarketScansGroupEventID)>
Public Class frmAddMarketScansGroup
    Inherits frmBase

    Private ReadOnly cmbList As New ComboBox With {.Name = "cmbList", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Drawing.Point(100, 12), .Width = 200}
    Private ReadOnly masIds() As String

    Public Sub New(ByVal asNames() As String, ByVal asIds() As String)
        masIds = asIds
        cmbList.Items.AddRange(asNames)
        If asNames.Length > 0 Then cmbList.SelectedIndex = 0
        Dim cmdOK As New Button With {.Name = "cmdOK", .Text = TL("OK"), .DialogResult = DialogResult.OK, .Location = New Drawing.Point(144, 44)}
        Dim cmdCancel As New Button With {.Name = "cmdCancel", .Text = TL("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(225, 44)}
        Controls.AddRange(New Control() {New Label With {.Text = TL("Market scan:"), .Location = New Drawing.Point(12, 15), .AutoSize = True}, cmbList, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Text = TL("Add Market Scans Group")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Drawing.Size(312, 78)
    End Sub

    ''' <summary>The ID of the scan chosen; Nothing when there is none.</summary>
    Public ReadOnly Property ListId() As String
        Get
            Return If(cmbList.SelectedIndex < 0, Nothing, masIds(cmbList.SelectedIndex))
        End Get
    End Property

    Public ReadOnly Property ListName() As String
        Get
            Return CStr(cmbList.SelectedItem)
        End Get
    End Property

End Class
