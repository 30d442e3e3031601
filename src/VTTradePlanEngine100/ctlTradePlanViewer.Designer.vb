Partial Class ctlTradePlanViewer
    Inherits DravoNo.ctlBase

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents fraTradePlan As System.Windows.Forms.GroupBox
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlTradePlanViewer))
        Me.fraTradePlan = New System.Windows.Forms.GroupBox
        Me.tdbTradePlan = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraTradePlan.SuspendLayout()
        CType(Me.tdbTradePlan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraTradePlan
        '
        Me.fraTradePlan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraTradePlan.Controls.Add(Me.tdbTradePlan)
        Me.fraTradePlan.Location = New System.Drawing.Point(0, 0)
        Me.fraTradePlan.Name = "fraTradePlan"
        Me.fraTradePlan.Size = New System.Drawing.Size(360, 220)
        Me.fraTradePlan.TabIndex = 20
        Me.fraTradePlan.TabStop = False
        Me.fraTradePlan.Text = "Trade Plan View"
        '
        'tdbTradePlan
        '
        Me.tdbTradePlan.AllowArrows = False
        Me.tdbTradePlan.AllowColMove = False
        Me.tdbTradePlan.AllowColSelect = False
        Me.tdbTradePlan.AllowFilter = False
        Me.tdbTradePlan.AllowRowSelect = False
        Me.tdbTradePlan.AllowSort = False
        Me.tdbTradePlan.AllowUpdate = False
        Me.tdbTradePlan.AllowUpdateOnBlur = False
        Me.tdbTradePlan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbTradePlan.ExtendRightColumn = True
        Me.tdbTradePlan.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbTradePlan.Images.Add(New System.Drawing.Bitmap(1, 1))
        Me.tdbTradePlan.Location = New System.Drawing.Point(4, 16)
        Me.tdbTradePlan.Name = "tdbTradePlan"
        Me.tdbTradePlan.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbTradePlan.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbTradePlan.PreviewInfo.ZoomFactor = 75
        Me.tdbTradePlan.RecordSelectors = False
        Me.tdbTradePlan.Size = New System.Drawing.Size(352, 200)
        Me.tdbTradePlan.TabIndex = 21
        '
        'ctlTradePlanViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.fraTradePlan)
        Me.Name = "ctlTradePlanViewer"
        Me.Size = New System.Drawing.Size(360, 220)
        Me.fraTradePlan.ResumeLayout(False)
        CType(Me.tdbTradePlan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tdbTradePlan As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
