<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVirtualStopDetails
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
    Friend WithEvents lblCurrent As System.Windows.Forms.Label
    Friend WithEvents lblNext As System.Windows.Forms.Label
    Friend WithEvents lblCurrentLevel As System.Windows.Forms.Label
    Friend WithEvents lblNextLevel As System.Windows.Forms.Label
    Friend WithEvents fraStopDetails As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCurrent = New System.Windows.Forms.Label
        Me.lblNext = New System.Windows.Forms.Label
        Me.lblCurrentLevel = New System.Windows.Forms.Label
        Me.lblNextLevel = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraStopDetails = New System.Windows.Forms.GroupBox
        Me.fraStopDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCurrent
        '
        Me.lblCurrent.Location = New System.Drawing.Point(8, 20)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(104, 16)
        Me.lblCurrent.TabIndex = 0
        Me.lblCurrent.Text = "Current Bar's Level:"
        '
        'lblNext
        '
        Me.lblNext.Location = New System.Drawing.Point(8, 40)
        Me.lblNext.Name = "lblNext"
        Me.lblNext.Size = New System.Drawing.Size(104, 16)
        Me.lblNext.TabIndex = 1
        Me.lblNext.Text = "Next Bar's Level:"
        '
        'lblCurrentLevel
        '
        Me.lblCurrentLevel.Location = New System.Drawing.Point(116, 20)
        Me.lblCurrentLevel.Name = "lblCurrentLevel"
        Me.lblCurrentLevel.Size = New System.Drawing.Size(102, 16)
        Me.lblCurrentLevel.TabIndex = 2
        '
        'lblNextLevel
        '
        Me.lblNextLevel.Location = New System.Drawing.Point(116, 40)
        Me.lblNextLevel.Name = "lblNextLevel"
        Me.lblNextLevel.Size = New System.Drawing.Size(102, 16)
        Me.lblNextLevel.TabIndex = 3
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(162, 68)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(64, 24)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        '
        'fraStopDetails
        '
        Me.fraStopDetails.Controls.Add(Me.lblCurrent)
        Me.fraStopDetails.Controls.Add(Me.lblNext)
        Me.fraStopDetails.Controls.Add(Me.lblCurrentLevel)
        Me.fraStopDetails.Controls.Add(Me.lblNextLevel)
        Me.fraStopDetails.Location = New System.Drawing.Point(4, 4)
        Me.fraStopDetails.Name = "fraStopDetails"
        Me.fraStopDetails.Size = New System.Drawing.Size(223, 60)
        Me.fraStopDetails.TabIndex = 7
        Me.fraStopDetails.TabStop = False
        Me.fraStopDetails.Text = "Stop Details For:"
        '
        'frmVirtualStopDetails
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(230, 96)
        Me.Controls.Add(Me.fraStopDetails)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVirtualStopDetails"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmVirtualStopDetails"
        Me.fraStopDetails.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
