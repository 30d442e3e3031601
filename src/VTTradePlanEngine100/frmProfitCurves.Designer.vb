<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProfitCurves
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
        Me.ctlProfitCurves1 = New VTTradePlanEngine100.ctlProfitCurves
        Me.SuspendLayout()
        '
        'ctlProfitCurves1
        '
        Me.ctlProfitCurves1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlProfitCurves1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlProfitCurves1.Location = New System.Drawing.Point(2, 1)
        Me.ctlProfitCurves1.Name = "ctlProfitCurves1"
        Me.ctlProfitCurves1.Size = New System.Drawing.Size(641, 304)
        Me.ctlProfitCurves1.TabIndex = 0
        '
        'frmProfitCurves
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(642, 304)
        Me.Controls.Add(Me.ctlProfitCurves1)
        Me.Name = "frmProfitCurves"
        Me.Text = "frmProfitCurves"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctlProfitCurves1 As VTTradePlanEngine100.ctlProfitCurves
End Class
