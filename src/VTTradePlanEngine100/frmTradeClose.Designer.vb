<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeClose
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
        Me.lblOverview = New System.Windows.Forms.Label
        Me.chkDoNotShow = New System.Windows.Forms.CheckBox
        Me.cmdSubmit = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblOverview
        '
        Me.lblOverview.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right
        Me.lblOverview.Location = New System.Drawing.Point(6, 6)
        Me.lblOverview.Name = "lblOverview"
        Me.lblOverview.Size = New System.Drawing.Size(345, 18)
        Me.lblOverview.TabIndex = 1
        Me.lblOverview.Text = "Are you sure you want to close all positions in DELL?"
        '
        'chkDoNotShow
        '
        Me.chkDoNotShow.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.chkDoNotShow.AutoSize = True
        Me.chkDoNotShow.Location = New System.Drawing.Point(6, 35)
        Me.chkDoNotShow.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkDoNotShow.Name = "chkDoNotShow"
        Me.chkDoNotShow.Size = New System.Drawing.Size(205, 17)
        Me.chkDoNotShow.TabIndex = 3
        Me.chkDoNotShow.Text = "Do not show trade confirmation again."
        Me.chkDoNotShow.UseVisualStyleBackColor = True
        '
        'cmdSubmit
        '
        Me.cmdSubmit.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdSubmit.Location = New System.Drawing.Point(287, 30)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.Size = New System.Drawing.Size(64, 24)
        Me.cmdSubmit.TabIndex = 5
        Me.cmdSubmit.Text = "Submit"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCancel.Location = New System.Drawing.Point(217, 30)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        '
        'frmTradeClose
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 57)
        Me.Controls.Add(Me.chkDoNotShow)
        Me.Controls.Add(Me.cmdSubmit)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblOverview)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTradeClose"
        Me.Text = "Close Positions?"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblOverview As System.Windows.Forms.Label
    Friend WithEvents chkDoNotShow As System.Windows.Forms.CheckBox
    Friend WithEvents cmdSubmit As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
