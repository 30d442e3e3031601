''' <summary>Add Market Scans Group: the market scan whose symbols make the group.</summary>
<ComClass(frmAddMarketScansGroupClassID, frmAddMarketScansGroupInterfaceID, frmAddMarketScansGroupEventID)>
Public Class frmAddMarketScansGroup
    Inherits frmBase

    Private ReadOnly cmbList As ComboBox
    Private ReadOnly masIds() As String

    Public Sub New(ByVal asNames() As String, ByVal asIds() As String)
        masIds = asIds
        cmbList = AddLine(Me, "Market scan:", New ComboBox With {.Name = "cmbList", .DropDownStyle = ComboBoxStyle.DropDownList}, 0)
        cmbList.Items.AddRange(asNames)
        If asNames.Length > 0 Then cmbList.SelectedIndex = 0
        AddButtons(Me, "Add Market Scans Group", 1)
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
