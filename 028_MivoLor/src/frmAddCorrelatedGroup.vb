''' <summary>Add Correlated Group: the symbol whose correlated symbols make the group, how many, over how many bars.</summary>
<ComClass(frmAddCorrelatedGroupClassID, frmAddCorrelatedGroupInterfaceID, frmAddCorrelatedGroupEventID)>
Public Class frmAddCorrelatedGroup
    Inherits frmBase

    Private ReadOnly txtSymbol As New TextBox With {.Name = "txtSymbol", .Location = New Drawing.Point(150, 12), .Width = 150}
    Private ReadOnly nudCount As New NumericUpDown With {.Name = "nudCount", .Location = New Drawing.Point(150, 42), .Width = 150, .Minimum = 1, .Maximum = 100, .Value = 5}
    Private ReadOnly nudBars As New NumericUpDown With {.Name = "nudBars", .Location = New Drawing.Point(150, 72), .Width = 150, .Minimum = 3, .Maximum = 10000, .Value = 20}

    Public Sub New(ByVal sSymbol As String)
        txtSymbol.Text = sSymbol
        Dim cmdOK As New Button With {.Name = "cmdOK", .Text = TL("OK"), .DialogResult = DialogResult.OK, .Location = New Drawing.Point(144, 104)}
        Dim cmdCancel As New Button With {.Name = "cmdCancel", .Text = TL("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(225, 104)}
        Controls.AddRange(New Control() {New Label With {.Text = TL("Symbol:"), .Location = New Drawing.Point(12, 15), .AutoSize = True}, txtSymbol,
            New Label With {.Text = TL("Correlated symbols:"), .Location = New Drawing.Point(12, 45), .AutoSize = True}, nudCount,
            New Label With {.Text = TL("Bars:"), .Location = New Drawing.Point(12, 75), .AutoSize = True}, nudBars, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Text = TL("Add Correlated Group")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Drawing.Size(312, 138)
    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            Return txtSymbol.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return CInt(nudCount.Value)
        End Get
    End Property

    Public ReadOnly Property Bars() As Integer
        Get
            Return CInt(nudBars.Value)
        End Get
    End Property

End Class
