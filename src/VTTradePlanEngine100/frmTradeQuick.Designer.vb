<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeQuick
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
        Me.cmbAccounts = New System.Windows.Forms.ComboBox
        Me.cmdSubmit = New System.Windows.Forms.Button
        Me.lblAccount = New System.Windows.Forms.Label
        Me.lblSymbol = New System.Windows.Forms.Label
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkKeepOnDesktop = New System.Windows.Forms.CheckBox
        Me.ctlOrderQuick = New VTTradePlanEngine100.ctlOrderQuick
        Me.ctlTradePositions = New VTTradePlanEngine100.ctlTradePositions
        Me.SuspendLayout()
        '
        'cmbAccounts
        '
        Me.cmbAccounts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAccounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccounts.Location = New System.Drawing.Point(406, 5)
        Me.cmbAccounts.Name = "cmbAccounts"
        Me.cmbAccounts.Size = New System.Drawing.Size(144, 21)
        Me.cmbAccounts.TabIndex = 0
        '
        'cmdSubmit
        '
        Me.cmdSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSubmit.Location = New System.Drawing.Point(557, 3)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.Size = New System.Drawing.Size(64, 24)
        Me.cmdSubmit.TabIndex = 1
        Me.cmdSubmit.Text = "Submit"
        '
        'lblAccount
        '
        Me.lblAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAccount.Location = New System.Drawing.Point(347, 8)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.Size = New System.Drawing.Size(57, 16)
        Me.lblAccount.TabIndex = 35
        Me.lblAccount.Text = "Account:"
        '
        'lblSymbol
        '
        Me.lblSymbol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSymbol.Location = New System.Drawing.Point(5, 6)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(335, 16)
        Me.lblSymbol.TabIndex = 36
        '
        'chkKeepOnDesktop
        '
        Me.chkKeepOnDesktop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkKeepOnDesktop.Location = New System.Drawing.Point(515, 174)
        Me.chkKeepOnDesktop.Margin = New System.Windows.Forms.Padding(2)
        Me.chkKeepOnDesktop.Name = "chkKeepOnDesktop"
        Me.chkKeepOnDesktop.Size = New System.Drawing.Size(112, 18)
        Me.chkKeepOnDesktop.TabIndex = 3
        Me.chkKeepOnDesktop.Text = "Keep On Desktop"
        Me.chkKeepOnDesktop.UseVisualStyleBackColor = True
        '
        'ctlOrderQuick
        '
        Me.ctlOrderQuick.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlOrderQuick.DP = Nothing
        Me.ctlOrderQuick.Location = New System.Drawing.Point(3, 71)
        Me.ctlOrderQuick.Margin = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.ctlOrderQuick.Name = "ctlOrderQuick"
        Me.ctlOrderQuick.Size = New System.Drawing.Size(619, 101)
        Me.ctlOrderQuick.TabIndex = 2
        '
        'ctlTradePositions
        '
        Me.ctlTradePositions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlTradePositions.AutoSize = True
        Me.ctlTradePositions.Location = New System.Drawing.Point(3, 28)
        Me.ctlTradePositions.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ctlTradePositions.Name = "ctlTradePositions"
        Me.ctlTradePositions.Size = New System.Drawing.Size(619, 40)
        Me.ctlTradePositions.TabIndex = 37
        '
        'frmTradeQuick
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(624, 193)
        Me.Controls.Add(Me.lblSymbol)
        Me.Controls.Add(Me.lblAccount)
        Me.Controls.Add(Me.cmbAccounts)
        Me.Controls.Add(Me.cmdSubmit)
        Me.Controls.Add(Me.ctlOrderQuick)
        Me.Controls.Add(Me.ctlTradePositions)
        Me.Controls.Add(Me.chkKeepOnDesktop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTradeQuick"
        Me.Text = "Quick Trade"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbAccounts As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSubmit As System.Windows.Forms.Button
    Friend WithEvents ctlOrderQuick As VTTradePlanEngine100.ctlOrderQuick
    Friend WithEvents lblAccount As System.Windows.Forms.Label
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents ctlTradePositions As VTTradePlanEngine100.ctlTradePositions
    Friend WithEvents chkKeepOnDesktop As System.Windows.Forms.CheckBox
End Class
