<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBlockFulcrum
    Inherits DravoNo.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblctlFulcrumSettings = New System.Windows.Forms.Label
        Me.fraFulcrumPosition = New System.Windows.Forms.GroupBox
        Me.cmdShortFormula = New System.Windows.Forms.Button
        Me.cmdLongFormula = New System.Windows.Forms.Button
        Me.txtShortPosition = New System.Windows.Forms.TextBox
        Me.txtLongPosition = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.fraTPSource = New System.Windows.Forms.GroupBox
        Me.chkRespectDirection = New System.Windows.Forms.CheckBox
        Me.lblTradePlan = New System.Windows.Forms.Label
        Me.lblTemplateBase = New System.Windows.Forms.Label
        Me.cmdEditTemplate = New System.Windows.Forms.Button
        Me.fraFulcrumPosition.SuspendLayout()
        Me.fraTPSource.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblctlFulcrumSettings
        '
        Me.lblctlFulcrumSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctlFulcrumSettings.Location = New System.Drawing.Point(4, 104)
        Me.lblctlFulcrumSettings.Name = "lblctlFulcrumSettings"
        Me.lblctlFulcrumSettings.Size = New System.Drawing.Size(523, 191)
        Me.lblctlFulcrumSettings.TabIndex = 4
        Me.lblctlFulcrumSettings.Text = "lblctlFulcrumSettings"
        Me.lblctlFulcrumSettings.Visible = False
        '
        'fraFulcrumPosition
        '
        Me.fraFulcrumPosition.Controls.Add(Me.cmdShortFormula)
        Me.fraFulcrumPosition.Controls.Add(Me.cmdLongFormula)
        Me.fraFulcrumPosition.Controls.Add(Me.txtShortPosition)
        Me.fraFulcrumPosition.Controls.Add(Me.txtLongPosition)
        Me.fraFulcrumPosition.Location = New System.Drawing.Point(4, 51)
        Me.fraFulcrumPosition.Name = "fraFulcrumPosition"
        Me.fraFulcrumPosition.Size = New System.Drawing.Size(524, 50)
        Me.fraFulcrumPosition.TabIndex = 3
        Me.fraFulcrumPosition.TabStop = False
        Me.fraFulcrumPosition.Text = "Fulcrum Position"
        '
        'cmdShortFormula
        '
        Me.cmdShortFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdShortFormula.Location = New System.Drawing.Point(267, 17)
        Me.cmdShortFormula.Name = "cmdShortFormula"
        Me.cmdShortFormula.Size = New System.Drawing.Size(89, 23)
        Me.cmdShortFormula.TabIndex = 2
        Me.cmdShortFormula.Text = "Short Position"
        '
        'cmdLongFormula
        '
        Me.cmdLongFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLongFormula.Location = New System.Drawing.Point(8, 17)
        Me.cmdLongFormula.Name = "cmdLongFormula"
        Me.cmdLongFormula.Size = New System.Drawing.Size(89, 23)
        Me.cmdLongFormula.TabIndex = 0
        Me.cmdLongFormula.Text = "Long Position"
        '
        'txtShortPosition
        '
        Me.txtShortPosition.Location = New System.Drawing.Point(362, 18)
        Me.txtShortPosition.MaxLength = 250
        Me.txtShortPosition.Name = "txtShortPosition"
        Me.txtShortPosition.Size = New System.Drawing.Size(156, 20)
        Me.txtShortPosition.TabIndex = 3
        Me.txtShortPosition.Text = "C"
        '
        'txtLongPosition
        '
        Me.txtLongPosition.Location = New System.Drawing.Point(103, 18)
        Me.txtLongPosition.MaxLength = 250
        Me.txtLongPosition.Name = "txtLongPosition"
        Me.txtLongPosition.Size = New System.Drawing.Size(156, 20)
        Me.txtLongPosition.TabIndex = 1
        Me.txtLongPosition.Text = "C"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(462, 297)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(392, 297)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'fraTPSource
        '
        Me.fraTPSource.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTPSource.Controls.Add(Me.chkRespectDirection)
        Me.fraTPSource.Controls.Add(Me.lblTradePlan)
        Me.fraTPSource.Controls.Add(Me.lblTemplateBase)
        Me.fraTPSource.Controls.Add(Me.cmdEditTemplate)
        Me.fraTPSource.Location = New System.Drawing.Point(4, 1)
        Me.fraTPSource.Name = "fraTPSource"
        Me.fraTPSource.Size = New System.Drawing.Size(523, 44)
        Me.fraTPSource.TabIndex = 5
        Me.fraTPSource.TabStop = False
        Me.fraTPSource.Text = "Trade Plan Source"
        '
        'chkRespectDirection
        '
        Me.chkRespectDirection.AutoSize = True
        Me.chkRespectDirection.Location = New System.Drawing.Point(362, 19)
        Me.chkRespectDirection.Name = "chkRespectDirection"
        Me.chkRespectDirection.Size = New System.Drawing.Size(143, 17)
        Me.chkRespectDirection.TabIndex = 28
        Me.chkRespectDirection.Text = "Respect Signal Direction"
        Me.chkRespectDirection.UseVisualStyleBackColor = True
        '
        'lblTradePlan
        '
        Me.lblTradePlan.Location = New System.Drawing.Point(126, 20)
        Me.lblTradePlan.Name = "lblTradePlan"
        Me.lblTradePlan.Size = New System.Drawing.Size(164, 16)
        Me.lblTradePlan.TabIndex = 27
        '
        'lblTemplateBase
        '
        Me.lblTemplateBase.Location = New System.Drawing.Point(8, 20)
        Me.lblTemplateBase.Name = "lblTemplateBase"
        Me.lblTemplateBase.Size = New System.Drawing.Size(112, 16)
        Me.lblTemplateBase.TabIndex = 18
        Me.lblTemplateBase.Text = "Trade Plan based on:"
        '
        'cmdEditTemplate
        '
        Me.cmdEditTemplate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditTemplate.Location = New System.Drawing.Point(292, 14)
        Me.cmdEditTemplate.Name = "cmdEditTemplate"
        Me.cmdEditTemplate.Size = New System.Drawing.Size(64, 24)
        Me.cmdEditTemplate.TabIndex = 23
        Me.cmdEditTemplate.Text = "Edit"
        '
        'frmBlockFulcrum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 323)
        Me.Controls.Add(Me.fraTPSource)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraFulcrumPosition)
        Me.Controls.Add(Me.lblctlFulcrumSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(536, 355)
        Me.MinimumSize = New System.Drawing.Size(536, 355)
        Me.Name = "frmBlockFulcrum"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Fulcrum"
        Me.fraFulcrumPosition.ResumeLayout(False)
        Me.fraFulcrumPosition.PerformLayout()
        Me.fraTPSource.ResumeLayout(False)
        Me.fraTPSource.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents lblctlFulcrumSettings As System.Windows.Forms.Label
    Friend WithEvents fraFulcrumPosition As System.Windows.Forms.GroupBox
    Friend WithEvents txtShortPosition As System.Windows.Forms.TextBox
    Friend WithEvents txtLongPosition As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdShortFormula As System.Windows.Forms.Button
    Friend WithEvents cmdLongFormula As System.Windows.Forms.Button
    Friend WithEvents fraTPSource As System.Windows.Forms.GroupBox
    Protected WithEvents lblTemplateBase As System.Windows.Forms.Label
    Friend WithEvents cmdEditTemplate As System.Windows.Forms.Button
    Protected WithEvents lblTradePlan As System.Windows.Forms.Label
    Friend WithEvents chkRespectDirection As System.Windows.Forms.CheckBox

End Class
