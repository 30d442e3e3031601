Imports DravoNo

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrderAdvanced
    Inherits frmBase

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
        Me.fraAdvancedOptions = New System.Windows.Forms.GroupBox
        Me.chkTimeTrigger = New System.Windows.Forms.CheckBox
        Me.chkAllorNone = New System.Windows.Forms.CheckBox
        Me.lblAllorNone = New System.Windows.Forms.Label
        Me.lblUSEastern = New System.Windows.Forms.Label
        Me.ctlTimePicker = New System.Windows.Forms.DateTimePicker
        Me.lblTimeTrigger = New System.Windows.Forms.Label
        Me.cmdSave = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.lblOrderRoute = New System.Windows.Forms.Label
        Me.cmbOrderRoutes = New System.Windows.Forms.ComboBox
        Me.fraAdvancedOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraAdvancedOptions
        '
        Me.fraAdvancedOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.fraAdvancedOptions.Controls.Add(Me.cmbOrderRoutes)
        Me.fraAdvancedOptions.Controls.Add(Me.lblOrderRoute)
        Me.fraAdvancedOptions.Controls.Add(Me.chkTimeTrigger)
        Me.fraAdvancedOptions.Controls.Add(Me.chkAllorNone)
        Me.fraAdvancedOptions.Controls.Add(Me.lblAllorNone)
        Me.fraAdvancedOptions.Controls.Add(Me.lblUSEastern)
        Me.fraAdvancedOptions.Controls.Add(Me.ctlTimePicker)
        Me.fraAdvancedOptions.Controls.Add(Me.lblTimeTrigger)
        Me.fraAdvancedOptions.Location = New System.Drawing.Point(4, 4)
        Me.fraAdvancedOptions.Name = "fraAdvancedOptions"
        Me.fraAdvancedOptions.Size = New System.Drawing.Size(268, 120)
        Me.fraAdvancedOptions.TabIndex = 83
        Me.fraAdvancedOptions.TabStop = False
        Me.fraAdvancedOptions.Text = "Advanced Options"
        '
        'chkTimeTrigger
        '
        Me.chkTimeTrigger.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkTimeTrigger.Location = New System.Drawing.Point(104, 44)
        Me.chkTimeTrigger.Name = "chkTimeTrigger"
        Me.chkTimeTrigger.Size = New System.Drawing.Size(158, 20)
        Me.chkTimeTrigger.TabIndex = 10
        Me.chkTimeTrigger.Text = "Use time trigger."
        '
        'chkAllorNone
        '
        Me.chkAllorNone.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAllorNone.Location = New System.Drawing.Point(104, 94)
        Me.chkAllorNone.Name = "chkAllorNone"
        Me.chkAllorNone.Size = New System.Drawing.Size(158, 20)
        Me.chkAllorNone.TabIndex = 13
        Me.chkAllorNone.Text = "Use All or None fill option."
        '
        'lblAllorNone
        '
        Me.lblAllorNone.Location = New System.Drawing.Point(8, 96)
        Me.lblAllorNone.Name = "lblAllorNone"
        Me.lblAllorNone.Size = New System.Drawing.Size(92, 16)
        Me.lblAllorNone.TabIndex = 94
        Me.lblAllorNone.Text = "All or None:"
        '
        'lblUSEastern
        '
        Me.lblUSEastern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUSEastern.Location = New System.Drawing.Point(196, 72)
        Me.lblUSEastern.Name = "lblUSEastern"
        Me.lblUSEastern.Size = New System.Drawing.Size(66, 16)
        Me.lblUSEastern.TabIndex = 12
        Me.lblUSEastern.Text = "US Eastern"
        '
        'ctlTimePicker
        '
        Me.ctlTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.ctlTimePicker.Location = New System.Drawing.Point(104, 68)
        Me.ctlTimePicker.MaxDate = New Date(1970, 1, 1, 16, 0, 0, 0)
        Me.ctlTimePicker.MinDate = New Date(1970, 1, 1, 9, 30, 0, 0)
        Me.ctlTimePicker.Name = "ctlTimePicker"
        Me.ctlTimePicker.ShowUpDown = True
        Me.ctlTimePicker.Size = New System.Drawing.Size(88, 20)
        Me.ctlTimePicker.TabIndex = 11
        Me.ctlTimePicker.Value = New Date(1970, 1, 1, 9, 30, 0, 0)
        '
        'lblTimeTrigger
        '
        Me.lblTimeTrigger.Location = New System.Drawing.Point(8, 46)
        Me.lblTimeTrigger.Name = "lblTimeTrigger"
        Me.lblTimeTrigger.Size = New System.Drawing.Size(92, 16)
        Me.lblTimeTrigger.TabIndex = 90
        Me.lblTimeTrigger.Text = "Time Trigger:"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(207, 129)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 16
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(137, 129)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblOrderRoute
        '
        Me.lblOrderRoute.Location = New System.Drawing.Point(8, 20)
        Me.lblOrderRoute.Name = "lblOrderRoute"
        Me.lblOrderRoute.Size = New System.Drawing.Size(92, 16)
        Me.lblOrderRoute.TabIndex = 125
        Me.lblOrderRoute.Text = "Order Route:"
        '
        'cmbOrderRoutes
        '
        Me.cmbOrderRoutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbOrderRoutes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderRoutes.Location = New System.Drawing.Point(104, 16)
        Me.cmbOrderRoutes.Name = "cmbOrderRoutes"
        Me.cmbOrderRoutes.Size = New System.Drawing.Size(158, 21)
        Me.cmbOrderRoutes.TabIndex = 126
        '
        'frmOrderAdvanced
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(275, 156)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.fraAdvancedOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmOrderAdvanced"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Advanced Order Options"
        Me.fraAdvancedOptions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraAdvancedOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllorNone As System.Windows.Forms.CheckBox
    Friend WithEvents lblAllorNone As System.Windows.Forms.Label
    Friend WithEvents lblUSEastern As System.Windows.Forms.Label
    Friend WithEvents ctlTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkTimeTrigger As System.Windows.Forms.CheckBox
    Friend WithEvents lblTimeTrigger As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblOrderRoute As System.Windows.Forms.Label
    Friend WithEvents cmbOrderRoutes As System.Windows.Forms.ComboBox
End Class
