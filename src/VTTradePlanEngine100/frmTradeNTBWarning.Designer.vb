<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeNTBWarning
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTradeNTBWarning))
        Me.lblOverview = New System.Windows.Forms.Label()
        Me.chkDoNotShow = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lnkLearnMore = New System.Windows.Forms.LinkLabel()
        Me.lblLearnMore = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblOverview
        '
        Me.lblOverview.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOverview.Location = New System.Drawing.Point(6, 6)
        Me.lblOverview.Name = "lblOverview"
        Me.lblOverview.Size = New System.Drawing.Size(409, 59)
        Me.lblOverview.TabIndex = 1
        '
        'chkDoNotShow
        '
        Me.chkDoNotShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDoNotShow.AutoSize = True
        Me.chkDoNotShow.Location = New System.Drawing.Point(6, 94)
        Me.chkDoNotShow.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkDoNotShow.Name = "chkDoNotShow"
        Me.chkDoNotShow.Size = New System.Drawing.Size(177, 17)
        Me.chkDoNotShow.TabIndex = 3
        Me.chkDoNotShow.Text = "Do not show this warning again."
        Me.chkDoNotShow.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(351, 89)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(64, 24)
        Me.cmdOK.TabIndex = 5
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(281, 89)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        '
        'lnkLearnMore
        '
        Me.lnkLearnMore.AutoSize = True
        Me.lnkLearnMore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkLearnMore.Location = New System.Drawing.Point(6, 65)
        Me.lnkLearnMore.Name = "lnkLearnMore"
        Me.lnkLearnMore.Size = New System.Drawing.Size(64, 13)
        Me.lnkLearnMore.TabIndex = 6
        Me.lnkLearnMore.TabStop = True
        Me.lnkLearnMore.Text = "Click here"
        '
        'lblLearnMore
        '
        Me.lblLearnMore.AutoSize = True
        Me.lblLearnMore.Location = New System.Drawing.Point(66, 66)
        Me.lblLearnMore.Name = "lblLearnMore"
        Me.lblLearnMore.Size = New System.Drawing.Size(251, 13)
        Me.lblLearnMore.TabIndex = 7
        Me.lblLearnMore.Text = "to learn more about trading Non-Time Based Charts."
        '
        'frmTradeNTBWarning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 116)
        Me.Controls.Add(Me.lblLearnMore)
        Me.Controls.Add(Me.lnkLearnMore)
        Me.Controls.Add(Me.chkDoNotShow)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblOverview)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTradeNTBWarning"
        Me.Text = "Non-Time Based Chart Warning"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblOverview As System.Windows.Forms.Label
    Friend WithEvents chkDoNotShow As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lnkLearnMore As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLearnMore As System.Windows.Forms.Label
End Class
