<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeSettings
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
        Me.components = New System.ComponentModel.Container()
		Me.fraTradeSettings = New System.Windows.Forms.GroupBox()
		Me.lblTradeConfirmation = New System.Windows.Forms.Label()
		Me.cmbDefaultOrderTypes = New System.Windows.Forms.ComboBox()
		Me.optTITradePlan = New System.Windows.Forms.RadioButton()
		Me.lblTradeInterface = New System.Windows.Forms.Label()
		Me.optTITradeManager = New System.Windows.Forms.RadioButton()
		Me.lblDefaultOrderType = New System.Windows.Forms.Label()
		Me.optTIQuickTrade = New System.Windows.Forms.RadioButton()
		Me.chkUseTradeConfirmation = New System.Windows.Forms.CheckBox()
		Me.lblDraggingChevron = New System.Windows.Forms.Label()
		Me.cmdSave = New System.Windows.Forms.Button()
		Me.cmdCancel = New System.Windows.Forms.Button()
		Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraTradeSettings.SuspendLayout()
		Me.SuspendLayout()
		'
		'fraTradeSettings
		'
		Me.fraTradeSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraTradeSettings.Controls.Add(Me.lblTradeConfirmation)
		Me.fraTradeSettings.Controls.Add(Me.cmbDefaultOrderTypes)
		Me.fraTradeSettings.Controls.Add(Me.optTITradePlan)
		Me.fraTradeSettings.Controls.Add(Me.lblTradeInterface)
		Me.fraTradeSettings.Controls.Add(Me.optTITradeManager)
		Me.fraTradeSettings.Controls.Add(Me.lblDefaultOrderType)
		Me.fraTradeSettings.Controls.Add(Me.optTIQuickTrade)
		Me.fraTradeSettings.Controls.Add(Me.chkUseTradeConfirmation)
		Me.fraTradeSettings.Controls.Add(Me.lblDraggingChevron)
		Me.fraTradeSettings.Location = New System.Drawing.Point(3, 3)
		Me.fraTradeSettings.Name = "fraTradeSettings"
		Me.fraTradeSettings.Size = New System.Drawing.Size(449, 85)
		Me.fraTradeSettings.TabIndex = 0
		Me.fraTradeSettings.TabStop = False
		Me.fraTradeSettings.Text = "Trade Settings"
		'
		'lblTradeConfirmation
		'
		Me.lblTradeConfirmation.Location = New System.Drawing.Point(3, 64)
		Me.lblTradeConfirmation.Name = "lblTradeConfirmation"
		Me.lblTradeConfirmation.Size = New System.Drawing.Size(120, 18)
		Me.lblTradeConfirmation.TabIndex = 41
		Me.lblTradeConfirmation.Text = "Trade confirmation:"
		'
		'cmbDefaultOrderTypes
		'
		Me.cmbDefaultOrderTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cmbDefaultOrderTypes.Location = New System.Drawing.Point(126, 37)
		Me.cmbDefaultOrderTypes.Name = "cmbDefaultOrderTypes"
		Me.cmbDefaultOrderTypes.Size = New System.Drawing.Size(105, 21)
		Me.cmbDefaultOrderTypes.TabIndex = 34
		'
		'optTITradePlan
		'
		Me.optTITradePlan.AutoSize = True
		Me.optTITradePlan.Location = New System.Drawing.Point(322, 15)
		Me.optTITradePlan.Name = "optTITradePlan"
		Me.optTITradePlan.Size = New System.Drawing.Size(77, 17)
		Me.optTITradePlan.TabIndex = 40
		Me.optTITradePlan.TabStop = True
		Me.optTITradePlan.Text = "Trade Plan"
		Me.optTITradePlan.UseVisualStyleBackColor = True
		'
		'lblTradeInterface
		'
		Me.lblTradeInterface.Location = New System.Drawing.Point(3, 16)
		Me.lblTradeInterface.Name = "lblTradeInterface"
		Me.lblTradeInterface.Size = New System.Drawing.Size(120, 18)
		Me.lblTradeInterface.TabIndex = 37
		Me.lblTradeInterface.Text = "Default trade interface:"
		'
		'optTITradeManager
		'
		Me.optTITradeManager.AutoSize = True
		Me.optTITradeManager.Location = New System.Drawing.Point(218, 15)
		Me.optTITradeManager.Name = "optTITradeManager"
		Me.optTITradeManager.Size = New System.Drawing.Size(98, 17)
		Me.optTITradeManager.TabIndex = 39
		Me.optTITradeManager.TabStop = True
		Me.optTITradeManager.Text = "Trade Manager"
		Me.optTITradeManager.UseVisualStyleBackColor = True
		'
		'lblDefaultOrderType
		'
		Me.lblDefaultOrderType.Location = New System.Drawing.Point(3, 40)
		Me.lblDefaultOrderType.Name = "lblDefaultOrderType"
		Me.lblDefaultOrderType.Size = New System.Drawing.Size(120, 18)
		Me.lblDefaultOrderType.TabIndex = 35
		Me.lblDefaultOrderType.Text = "Default order type is:"
		'
		'optTIQuickTrade
		'
		Me.optTIQuickTrade.AutoSize = True
		Me.optTIQuickTrade.Location = New System.Drawing.Point(128, 15)
		Me.optTIQuickTrade.Name = "optTIQuickTrade"
		Me.optTIQuickTrade.Size = New System.Drawing.Size(84, 17)
		Me.optTIQuickTrade.TabIndex = 38
		Me.optTIQuickTrade.TabStop = True
		Me.optTIQuickTrade.Text = "Quick Trade"
		Me.optTIQuickTrade.UseVisualStyleBackColor = True
		'
		'chkUseTradeConfirmation
		'
		Me.chkUseTradeConfirmation.Location = New System.Drawing.Point(126, 63)
		Me.chkUseTradeConfirmation.Name = "chkUseTradeConfirmation"
		Me.chkUseTradeConfirmation.Size = New System.Drawing.Size(183, 20)
		Me.chkUseTradeConfirmation.TabIndex = 36
		Me.chkUseTradeConfirmation.Text = "Always use trade confirmation."
		'
		'lblDraggingChevron
		'
		Me.lblDraggingChevron.Location = New System.Drawing.Point(235, 40)
		Me.lblDraggingChevron.Name = "lblDraggingChevron"
		Me.lblDraggingChevron.Size = New System.Drawing.Size(207, 18)
		Me.lblDraggingChevron.TabIndex = 42
		Me.lblDraggingChevron.Text = "when dragging chevron to enter a trade."
		'
		'cmdSave
		'
		Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdSave.Location = New System.Drawing.Point(387, 90)
		Me.cmdSave.Name = "cmdSave"
		Me.cmdSave.Size = New System.Drawing.Size(64, 24)
		Me.cmdSave.TabIndex = 4
		Me.cmdSave.Text = "Save"
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdCancel.Location = New System.Drawing.Point(317, 90)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
		Me.cmdCancel.TabIndex = 3
		Me.cmdCancel.Text = "Cancel"
		'
		'frmTradeSettings
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(454, 117)
		Me.Controls.Add(Me.cmdSave)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.fraTradeSettings)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.Name = "frmTradeSettings"
		Me.Text = "Trade Settings"
		Me.fraTradeSettings.ResumeLayout(False)
		Me.fraTradeSettings.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
    Friend WithEvents fraTradeSettings As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents lblTradeConfirmation As System.Windows.Forms.Label
	Friend WithEvents cmbDefaultOrderTypes As System.Windows.Forms.ComboBox
	Friend WithEvents optTITradePlan As System.Windows.Forms.RadioButton
	Friend WithEvents lblTradeInterface As System.Windows.Forms.Label
	Friend WithEvents optTITradeManager As System.Windows.Forms.RadioButton
	Friend WithEvents lblDefaultOrderType As System.Windows.Forms.Label
	Friend WithEvents optTIQuickTrade As System.Windows.Forms.RadioButton
	Friend WithEvents chkUseTradeConfirmation As System.Windows.Forms.CheckBox
	Friend WithEvents lblDraggingChevron As System.Windows.Forms.Label
	Friend WithEvents ttMain As System.Windows.Forms.ToolTip
End Class
