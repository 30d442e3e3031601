<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFormulaBuilder
    Inherits DravoNo.frmBase

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblFormula As System.Windows.Forms.Label
    Friend WithEvents pnlEditor As System.Windows.Forms.Panel
    Friend WithEvents txtMessages As System.Windows.Forms.TextBox
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents cmdSymbol As System.Windows.Forms.Button
    Friend WithEvents cmdCheck As System.Windows.Forms.Button
    Friend WithEvents cmdSaveToLibrary As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblFormula = New System.Windows.Forms.Label()
        Me.pnlEditor = New System.Windows.Forms.Panel()
        Me.txtMessages = New System.Windows.Forms.TextBox()
        Me.lblSymbol = New System.Windows.Forms.Label()
        Me.cmdSymbol = New System.Windows.Forms.Button()
        Me.cmdCheck = New System.Windows.Forms.Button()
        Me.cmdSaveToLibrary = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblFormula
        '
        Me.lblFormula.Location = New System.Drawing.Point(8, 8)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(460, 16)
        Me.lblFormula.TabIndex = 0
        Me.lblFormula.Text = "Formula:"
        '
        'pnlEditor
        '
        Me.pnlEditor.Location = New System.Drawing.Point(8, 28)
        Me.pnlEditor.Name = "pnlEditor"
        Me.pnlEditor.Size = New System.Drawing.Size(460, 180)
        Me.pnlEditor.TabIndex = 1
        '
        'txtMessages
        '
        Me.txtMessages.Location = New System.Drawing.Point(8, 216)
        Me.txtMessages.Multiline = True
        Me.txtMessages.Name = "txtMessages"
        Me.txtMessages.ReadOnly = True
        Me.txtMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessages.Size = New System.Drawing.Size(460, 64)
        Me.txtMessages.TabIndex = 2
        '
        'lblSymbol
        '
        Me.lblSymbol.Location = New System.Drawing.Point(92, 292)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(120, 16)
        Me.lblSymbol.TabIndex = 4
        Me.lblSymbol.Text = "Current"
        '
        'cmdSymbol
        '
        Me.cmdSymbol.Location = New System.Drawing.Point(8, 288)
        Me.cmdSymbol.Name = "cmdSymbol"
        Me.cmdSymbol.TabIndex = 3
        Me.cmdSymbol.Text = "&Symbol..."
        '
        'cmdCheck
        '
        Me.cmdCheck.Location = New System.Drawing.Point(228, 288)
        Me.cmdCheck.Name = "cmdCheck"
        Me.cmdCheck.TabIndex = 5
        Me.cmdCheck.Text = "C&heck"
        '
        'cmdSaveToLibrary
        '
        Me.cmdSaveToLibrary.Location = New System.Drawing.Point(308, 288)
        Me.cmdSaveToLibrary.Name = "cmdSaveToLibrary"
        Me.cmdSaveToLibrary.Size = New System.Drawing.Size(160, 23)
        Me.cmdSaveToLibrary.TabIndex = 6
        Me.cmdSaveToLibrary.Text = "Save to &Library..."
        '
        'cmdApply
        '
        Me.cmdApply.Location = New System.Drawing.Point(228, 320)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.TabIndex = 7
        Me.cmdApply.Text = "&Apply"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(308, 320)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 8
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(388, 320)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 23)
        Me.cmdCancel.TabIndex = 9
        Me.cmdCancel.Text = "&Cancel"
        '
        'frmFormulaBuilder
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(476, 352)
        Me.Controls.Add(Me.lblFormula)
        Me.Controls.Add(Me.pnlEditor)
        Me.Controls.Add(Me.txtMessages)
        Me.Controls.Add(Me.cmdSymbol)
        Me.Controls.Add(Me.lblSymbol)
        Me.Controls.Add(Me.cmdCheck)
        Me.Controls.Add(Me.cmdSaveToLibrary)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = New System.Drawing.Icon(GetType(frmFormulaBuilder), "Blank.ico")
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFormulaBuilder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Formula Builder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
