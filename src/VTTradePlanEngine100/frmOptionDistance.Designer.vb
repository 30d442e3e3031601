<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionDistance
    Inherits DravoNo.frmBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtMaxStrike = New System.Windows.Forms.TextBox
        Me.txtMinStrike = New System.Windows.Forms.TextBox
        Me.txtMinExpiration = New System.Windows.Forms.TextBox
        Me.txtMaxExpiration = New System.Windows.Forms.TextBox
        Me.lblLegSegment = New System.Windows.Forms.Label
        Me.lblMinStrike = New System.Windows.Forms.Label
        Me.lblMaxStrike = New System.Windows.Forms.Label
        Me.lblMinExpiration = New System.Windows.Forms.Label
        Me.lblMaxExpiration = New System.Windows.Forms.Label
        Me.cmbLeg = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(72, 148)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(142, 148)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 14
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'txtMaxStrike
        '
        Me.txtMaxStrike.Location = New System.Drawing.Point(146, 66)
        Me.txtMaxStrike.MaxLength = 3
        Me.txtMaxStrike.Name = "txtMaxStrike"
        Me.txtMaxStrike.Size = New System.Drawing.Size(60, 20)
        Me.txtMaxStrike.TabIndex = 34
        '
        'txtMinStrike
        '
        Me.txtMinStrike.Location = New System.Drawing.Point(146, 38)
        Me.txtMinStrike.MaxLength = 3
        Me.txtMinStrike.Name = "txtMinStrike"
        Me.txtMinStrike.Size = New System.Drawing.Size(60, 20)
        Me.txtMinStrike.TabIndex = 33
        '
        'txtMinExpiration
        '
        Me.txtMinExpiration.Location = New System.Drawing.Point(146, 94)
        Me.txtMinExpiration.MaxLength = 3
        Me.txtMinExpiration.Name = "txtMinExpiration"
        Me.txtMinExpiration.Size = New System.Drawing.Size(60, 20)
        Me.txtMinExpiration.TabIndex = 35
        '
        'txtMaxExpiration
        '
        Me.txtMaxExpiration.Location = New System.Drawing.Point(146, 122)
        Me.txtMaxExpiration.MaxLength = 3
        Me.txtMaxExpiration.Name = "txtMaxExpiration"
        Me.txtMaxExpiration.Size = New System.Drawing.Size(60, 20)
        Me.txtMaxExpiration.TabIndex = 36
        '
        'lblLegSegment
        '
        Me.lblLegSegment.Location = New System.Drawing.Point(6, 10)
        Me.lblLegSegment.Name = "lblLegSegment"
        Me.lblLegSegment.Size = New System.Drawing.Size(92, 20)
        Me.lblLegSegment.TabIndex = 37
        Me.lblLegSegment.Text = "Leg Segment:"
        Me.lblLegSegment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMinStrike
        '
        Me.lblMinStrike.Location = New System.Drawing.Point(6, 38)
        Me.lblMinStrike.Name = "lblMinStrike"
        Me.lblMinStrike.Size = New System.Drawing.Size(92, 20)
        Me.lblMinStrike.TabIndex = 38
        Me.lblMinStrike.Text = "Minimum Strike:"
        Me.lblMinStrike.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMaxStrike
        '
        Me.lblMaxStrike.Location = New System.Drawing.Point(6, 66)
        Me.lblMaxStrike.Name = "lblMaxStrike"
        Me.lblMaxStrike.Size = New System.Drawing.Size(92, 20)
        Me.lblMaxStrike.TabIndex = 39
        Me.lblMaxStrike.Text = "Maximum Strike:"
        Me.lblMaxStrike.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMinExpiration
        '
        Me.lblMinExpiration.Location = New System.Drawing.Point(6, 94)
        Me.lblMinExpiration.Name = "lblMinExpiration"
        Me.lblMinExpiration.Size = New System.Drawing.Size(116, 20)
        Me.lblMinExpiration.TabIndex = 40
        Me.lblMinExpiration.Text = "Minimum Expiration:"
        Me.lblMinExpiration.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMaxExpiration
        '
        Me.lblMaxExpiration.Location = New System.Drawing.Point(6, 122)
        Me.lblMaxExpiration.Name = "lblMaxExpiration"
        Me.lblMaxExpiration.Size = New System.Drawing.Size(116, 20)
        Me.lblMaxExpiration.TabIndex = 41
        Me.lblMaxExpiration.Text = "Maximum Expiration:"
        Me.lblMaxExpiration.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbLeg
        '
        Me.cmbLeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLeg.FormattingEnabled = True
        Me.cmbLeg.Location = New System.Drawing.Point(146, 9)
        Me.cmbLeg.MaxDropDownItems = 100
        Me.cmbLeg.Name = "cmbLeg"
        Me.cmbLeg.Size = New System.Drawing.Size(60, 21)
        Me.cmbLeg.TabIndex = 42
        '
        'frmOptionDistance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(211, 179)
        Me.Controls.Add(Me.cmbLeg)
        Me.Controls.Add(Me.lblMaxExpiration)
        Me.Controls.Add(Me.lblMinExpiration)
        Me.Controls.Add(Me.lblMaxStrike)
        Me.Controls.Add(Me.lblMinStrike)
        Me.Controls.Add(Me.lblLegSegment)
        Me.Controls.Add(Me.txtMaxExpiration)
        Me.Controls.Add(Me.txtMinExpiration)
        Me.Controls.Add(Me.txtMaxStrike)
        Me.Controls.Add(Me.txtMinStrike)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmOptionDistance"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Option Distance"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents txtMaxStrike As System.Windows.Forms.TextBox
    Friend WithEvents txtMinStrike As System.Windows.Forms.TextBox
    Friend WithEvents txtMinExpiration As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxExpiration As System.Windows.Forms.TextBox
    Friend WithEvents lblLegSegment As System.Windows.Forms.Label
    Friend WithEvents lblMinStrike As System.Windows.Forms.Label
    Friend WithEvents lblMaxStrike As System.Windows.Forms.Label
    Friend WithEvents lblMinExpiration As System.Windows.Forms.Label
    Friend WithEvents lblMaxExpiration As System.Windows.Forms.Label
    Friend WithEvents cmbLeg As System.Windows.Forms.ComboBox
End Class
