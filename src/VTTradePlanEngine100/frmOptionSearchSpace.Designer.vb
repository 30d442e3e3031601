<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionSearchSpace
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptionSearchSpace))
        Me.lblExpPlusExps = New System.Windows.Forms.Label()
        Me.lblExpMinusExps = New System.Windows.Forms.Label()
        Me.txtExpMaxOffset = New System.Windows.Forms.TextBox()
        Me.lblExpPlus = New System.Windows.Forms.Label()
        Me.txtExpMinOffset = New System.Windows.Forms.TextBox()
        Me.lblExpMinus = New System.Windows.Forms.Label()
        Me.lblStrikesPlus = New System.Windows.Forms.Label()
        Me.txtStrikeMaxOffset = New System.Windows.Forms.TextBox()
        Me.lblStrikePlus = New System.Windows.Forms.Label()
        Me.lblStrikeMinus = New System.Windows.Forms.Label()
        Me.lblStrikesMinus = New System.Windows.Forms.Label()
        Me.txtStrikeMinOffset = New System.Windows.Forms.TextBox()
        Me.lblExpRange = New System.Windows.Forms.Label()
        Me.lblStrikeRange = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraSearchSettings = New System.Windows.Forms.GroupBox()
        Me.chkAllowExpiration = New System.Windows.Forms.CheckBox()
        Me.chkAllowCrossATM = New System.Windows.Forms.CheckBox()
        Me.cmdNewEquivalency = New System.Windows.Forms.Button()
        Me.tdbSearchSpace = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.tdbEquivalencies = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.fraEquivalencies = New System.Windows.Forms.GroupBox()
        Me.lstEquivalencies = New System.Windows.Forms.ListBox()
        Me.cmdDeleteEquivalency = New System.Windows.Forms.Button()
        Me.fraDistances = New System.Windows.Forms.GroupBox()
        Me.lstDistances = New System.Windows.Forms.ListBox()
        Me.cmdDeleteDistance = New System.Windows.Forms.Button()
        Me.cmdNewDistance = New System.Windows.Forms.Button()
        Me.fraSearchObjective = New System.Windows.Forms.GroupBox()
        Me.lblRankBy = New System.Windows.Forms.Label()
        Me.pnlSearchObj = New System.Windows.Forms.Panel()
        Me.optLowest = New System.Windows.Forms.RadioButton()
        Me.optHighest = New System.Windows.Forms.RadioButton()
        Me.cmbSearchObjective = New System.Windows.Forms.ComboBox()
        Me.fraSearchSettings.SuspendLayout()
        CType(Me.tdbSearchSpace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tdbEquivalencies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraEquivalencies.SuspendLayout()
        Me.fraDistances.SuspendLayout()
        Me.fraSearchObjective.SuspendLayout()
        Me.pnlSearchObj.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblExpPlusExps
        '
        Me.lblExpPlusExps.Location = New System.Drawing.Point(340, 64)
        Me.lblExpPlusExps.Name = "lblExpPlusExps"
        Me.lblExpPlusExps.Size = New System.Drawing.Size(46, 20)
        Me.lblExpPlusExps.TabIndex = 38
        Me.lblExpPlusExps.Text = "Months"
        Me.lblExpPlusExps.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblExpMinusExps
        '
        Me.lblExpMinusExps.Location = New System.Drawing.Point(192, 64)
        Me.lblExpMinusExps.Name = "lblExpMinusExps"
        Me.lblExpMinusExps.Size = New System.Drawing.Size(56, 20)
        Me.lblExpMinusExps.TabIndex = 37
        Me.lblExpMinusExps.Text = "Months"
        Me.lblExpMinusExps.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtExpMaxOffset
        '
        Me.txtExpMaxOffset.Location = New System.Drawing.Point(312, 64)
        Me.txtExpMaxOffset.MaxLength = 3
        Me.txtExpMaxOffset.Name = "txtExpMaxOffset"
        Me.txtExpMaxOffset.Size = New System.Drawing.Size(24, 20)
        Me.txtExpMaxOffset.TabIndex = 4
        '
        'lblExpPlus
        '
        Me.lblExpPlus.Location = New System.Drawing.Point(252, 64)
        Me.lblExpPlus.Name = "lblExpPlus"
        Me.lblExpPlus.Size = New System.Drawing.Size(56, 20)
        Me.lblExpPlus.TabIndex = 35
        Me.lblExpPlus.Text = "Plus:"
        Me.lblExpPlus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtExpMinOffset
        '
        Me.txtExpMinOffset.Location = New System.Drawing.Point(164, 64)
        Me.txtExpMinOffset.MaxLength = 3
        Me.txtExpMinOffset.Name = "txtExpMinOffset"
        Me.txtExpMinOffset.Size = New System.Drawing.Size(24, 20)
        Me.txtExpMinOffset.TabIndex = 3
        '
        'lblExpMinus
        '
        Me.lblExpMinus.Location = New System.Drawing.Point(104, 64)
        Me.lblExpMinus.Name = "lblExpMinus"
        Me.lblExpMinus.Size = New System.Drawing.Size(54, 20)
        Me.lblExpMinus.TabIndex = 33
        Me.lblExpMinus.Text = "Minus:"
        Me.lblExpMinus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStrikesPlus
        '
        Me.lblStrikesPlus.Location = New System.Drawing.Point(340, 18)
        Me.lblStrikesPlus.Name = "lblStrikesPlus"
        Me.lblStrikesPlus.Size = New System.Drawing.Size(46, 20)
        Me.lblStrikesPlus.TabIndex = 32
        Me.lblStrikesPlus.Text = "Strikes"
        Me.lblStrikesPlus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStrikeMaxOffset
        '
        Me.txtStrikeMaxOffset.Location = New System.Drawing.Point(312, 18)
        Me.txtStrikeMaxOffset.MaxLength = 3
        Me.txtStrikeMaxOffset.Name = "txtStrikeMaxOffset"
        Me.txtStrikeMaxOffset.Size = New System.Drawing.Size(24, 20)
        Me.txtStrikeMaxOffset.TabIndex = 1
        '
        'lblStrikePlus
        '
        Me.lblStrikePlus.Location = New System.Drawing.Point(252, 18)
        Me.lblStrikePlus.Name = "lblStrikePlus"
        Me.lblStrikePlus.Size = New System.Drawing.Size(54, 20)
        Me.lblStrikePlus.TabIndex = 30
        Me.lblStrikePlus.Text = "Plus:"
        Me.lblStrikePlus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStrikeMinus
        '
        Me.lblStrikeMinus.Location = New System.Drawing.Point(104, 18)
        Me.lblStrikeMinus.Name = "lblStrikeMinus"
        Me.lblStrikeMinus.Size = New System.Drawing.Size(54, 20)
        Me.lblStrikeMinus.TabIndex = 28
        Me.lblStrikeMinus.Text = "Minus:"
        Me.lblStrikeMinus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStrikesMinus
        '
        Me.lblStrikesMinus.Location = New System.Drawing.Point(192, 18)
        Me.lblStrikesMinus.Name = "lblStrikesMinus"
        Me.lblStrikesMinus.Size = New System.Drawing.Size(56, 20)
        Me.lblStrikesMinus.TabIndex = 27
        Me.lblStrikesMinus.Text = "Strikes"
        Me.lblStrikesMinus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtStrikeMinOffset
        '
        Me.txtStrikeMinOffset.Location = New System.Drawing.Point(164, 18)
        Me.txtStrikeMinOffset.MaxLength = 3
        Me.txtStrikeMinOffset.Name = "txtStrikeMinOffset"
        Me.txtStrikeMinOffset.Size = New System.Drawing.Size(24, 20)
        Me.txtStrikeMinOffset.TabIndex = 0
        '
        'lblExpRange
        '
        Me.lblExpRange.Location = New System.Drawing.Point(8, 64)
        Me.lblExpRange.Name = "lblExpRange"
        Me.lblExpRange.Size = New System.Drawing.Size(92, 20)
        Me.lblExpRange.TabIndex = 8
        Me.lblExpRange.Text = "Expiration"
        Me.lblExpRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblStrikeRange
        '
        Me.lblStrikeRange.Location = New System.Drawing.Point(8, 18)
        Me.lblStrikeRange.Name = "lblStrikeRange"
        Me.lblStrikeRange.Size = New System.Drawing.Size(92, 20)
        Me.lblStrikeRange.TabIndex = 6
        Me.lblStrikeRange.Text = "Strike Range"
        Me.lblStrikeRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(262, 437)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(332, 437)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 14
        Me.cmdSave.Text = "&Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'fraSearchSettings
        '
        Me.fraSearchSettings.Controls.Add(Me.chkAllowExpiration)
        Me.fraSearchSettings.Controls.Add(Me.chkAllowCrossATM)
        Me.fraSearchSettings.Controls.Add(Me.lblExpPlusExps)
        Me.fraSearchSettings.Controls.Add(Me.lblExpMinusExps)
        Me.fraSearchSettings.Controls.Add(Me.txtExpMaxOffset)
        Me.fraSearchSettings.Controls.Add(Me.lblExpPlus)
        Me.fraSearchSettings.Controls.Add(Me.txtExpMinOffset)
        Me.fraSearchSettings.Controls.Add(Me.lblExpMinus)
        Me.fraSearchSettings.Controls.Add(Me.lblStrikesPlus)
        Me.fraSearchSettings.Controls.Add(Me.txtStrikeMaxOffset)
        Me.fraSearchSettings.Controls.Add(Me.lblStrikePlus)
        Me.fraSearchSettings.Controls.Add(Me.lblStrikeMinus)
        Me.fraSearchSettings.Controls.Add(Me.lblStrikesMinus)
        Me.fraSearchSettings.Controls.Add(Me.txtStrikeMinOffset)
        Me.fraSearchSettings.Controls.Add(Me.lblStrikeRange)
        Me.fraSearchSettings.Controls.Add(Me.lblExpRange)
        Me.fraSearchSettings.Location = New System.Drawing.Point(3, 56)
        Me.fraSearchSettings.Name = "fraSearchSettings"
        Me.fraSearchSettings.Size = New System.Drawing.Size(393, 113)
        Me.fraSearchSettings.TabIndex = 28
        Me.fraSearchSettings.TabStop = False
        Me.fraSearchSettings.Text = "Search Settings"
        '
        'chkAllowExpiration
        '
        Me.chkAllowExpiration.Location = New System.Drawing.Point(164, 88)
        Me.chkAllowExpiration.Name = "chkAllowExpiration"
        Me.chkAllowExpiration.Size = New System.Drawing.Size(208, 17)
        Me.chkAllowExpiration.TabIndex = 5
        Me.chkAllowExpiration.Text = "Allow Expiration within Target Range"
        Me.chkAllowExpiration.UseVisualStyleBackColor = True
        '
        'chkAllowCrossATM
        '
        Me.chkAllowCrossATM.Location = New System.Drawing.Point(164, 42)
        Me.chkAllowCrossATM.Name = "chkAllowCrossATM"
        Me.chkAllowCrossATM.Size = New System.Drawing.Size(164, 17)
        Me.chkAllowCrossATM.TabIndex = 2
        Me.chkAllowCrossATM.Text = "Allow Strikes to Cross ATM"
        Me.chkAllowCrossATM.UseVisualStyleBackColor = True
        '
        'cmdNewEquivalency
        '
        Me.cmdNewEquivalency.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewEquivalency.Location = New System.Drawing.Point(312, 19)
        Me.cmdNewEquivalency.Name = "cmdNewEquivalency"
        Me.cmdNewEquivalency.Size = New System.Drawing.Size(64, 24)
        Me.cmdNewEquivalency.TabIndex = 47
        Me.cmdNewEquivalency.Text = "New"
        Me.cmdNewEquivalency.UseVisualStyleBackColor = True
        '
        'tdbSearchSpace
        '
        Me.tdbSearchSpace.AllowAddNew = True
        Me.tdbSearchSpace.AllowArrows = False
        Me.tdbSearchSpace.AllowColMove = False
        Me.tdbSearchSpace.AllowColSelect = False
        Me.tdbSearchSpace.AllowDelete = True
        Me.tdbSearchSpace.AllowFilter = False
        Me.tdbSearchSpace.AllowSort = False
        Me.tdbSearchSpace.ExtendRightColumn = True
        Me.tdbSearchSpace.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbSearchSpace.Images.Add(New System.Drawing.Bitmap(1, 1))
        Me.tdbSearchSpace.Location = New System.Drawing.Point(453, 214)
        Me.tdbSearchSpace.Name = "tdbSearchSpace"
        Me.tdbSearchSpace.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbSearchSpace.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbSearchSpace.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbSearchSpace.RecordSelectors = False
        Me.tdbSearchSpace.RecordSelectorWidth = 16
        Me.tdbSearchSpace.Size = New System.Drawing.Size(366, 71)
        Me.tdbSearchSpace.TabIndex = 46
        Me.tdbSearchSpace.Text = "C1TrueDBGrid1"
        '
        'tdbEquivalencies
        '
        Me.tdbEquivalencies.AllowAddNew = True
        Me.tdbEquivalencies.AllowArrows = False
        Me.tdbEquivalencies.AllowColMove = False
        Me.tdbEquivalencies.AllowColSelect = False
        Me.tdbEquivalencies.AllowDelete = True
        Me.tdbEquivalencies.AllowFilter = False
        Me.tdbEquivalencies.AllowSort = False
        Me.tdbEquivalencies.ExtendRightColumn = True
        Me.tdbEquivalencies.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbEquivalencies.Images.Add(New System.Drawing.Bitmap(1, 1))
        Me.tdbEquivalencies.Location = New System.Drawing.Point(541, 138)
        Me.tdbEquivalencies.Name = "tdbEquivalencies"
        Me.tdbEquivalencies.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbEquivalencies.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbEquivalencies.PreviewInfo.ZoomFactor = 75.0R
        Me.tdbEquivalencies.RecordSelectors = False
        Me.tdbEquivalencies.Size = New System.Drawing.Size(190, 70)
        Me.tdbEquivalencies.TabIndex = 45
        Me.tdbEquivalencies.Text = "C1TrueDBGrid1"
        '
        'fraEquivalencies
        '
        Me.fraEquivalencies.Controls.Add(Me.lstEquivalencies)
        Me.fraEquivalencies.Controls.Add(Me.cmdDeleteEquivalency)
        Me.fraEquivalencies.Controls.Add(Me.cmdNewEquivalency)
        Me.fraEquivalencies.Location = New System.Drawing.Point(3, 175)
        Me.fraEquivalencies.Name = "fraEquivalencies"
        Me.fraEquivalencies.Size = New System.Drawing.Size(393, 117)
        Me.fraEquivalencies.TabIndex = 50
        Me.fraEquivalencies.TabStop = False
        Me.fraEquivalencies.Text = "Equivalencies"
        '
        'lstEquivalencies
        '
        Me.lstEquivalencies.FormattingEnabled = True
        Me.lstEquivalencies.Location = New System.Drawing.Point(6, 19)
        Me.lstEquivalencies.Name = "lstEquivalencies"
        Me.lstEquivalencies.Size = New System.Drawing.Size(300, 95)
        Me.lstEquivalencies.TabIndex = 54
        '
        'cmdDeleteEquivalency
        '
        Me.cmdDeleteEquivalency.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteEquivalency.Location = New System.Drawing.Point(312, 49)
        Me.cmdDeleteEquivalency.Name = "cmdDeleteEquivalency"
        Me.cmdDeleteEquivalency.Size = New System.Drawing.Size(64, 24)
        Me.cmdDeleteEquivalency.TabIndex = 50
        Me.cmdDeleteEquivalency.Text = "Delete"
        Me.cmdDeleteEquivalency.UseVisualStyleBackColor = True
        '
        'fraDistances
        '
        Me.fraDistances.Controls.Add(Me.lstDistances)
        Me.fraDistances.Controls.Add(Me.cmdDeleteDistance)
        Me.fraDistances.Controls.Add(Me.cmdNewDistance)
        Me.fraDistances.Location = New System.Drawing.Point(3, 298)
        Me.fraDistances.Name = "fraDistances"
        Me.fraDistances.Size = New System.Drawing.Size(393, 122)
        Me.fraDistances.TabIndex = 51
        Me.fraDistances.TabStop = False
        Me.fraDistances.Text = "Distances"
        '
        'lstDistances
        '
        Me.lstDistances.FormattingEnabled = True
        Me.lstDistances.Location = New System.Drawing.Point(6, 17)
        Me.lstDistances.Name = "lstDistances"
        Me.lstDistances.Size = New System.Drawing.Size(300, 95)
        Me.lstDistances.TabIndex = 57
        '
        'cmdDeleteDistance
        '
        Me.cmdDeleteDistance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteDistance.Location = New System.Drawing.Point(312, 47)
        Me.cmdDeleteDistance.Name = "cmdDeleteDistance"
        Me.cmdDeleteDistance.Size = New System.Drawing.Size(64, 24)
        Me.cmdDeleteDistance.TabIndex = 56
        Me.cmdDeleteDistance.Text = "Delete"
        Me.cmdDeleteDistance.UseVisualStyleBackColor = True
        '
        'cmdNewDistance
        '
        Me.cmdNewDistance.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewDistance.Location = New System.Drawing.Point(312, 17)
        Me.cmdNewDistance.Name = "cmdNewDistance"
        Me.cmdNewDistance.Size = New System.Drawing.Size(64, 24)
        Me.cmdNewDistance.TabIndex = 55
        Me.cmdNewDistance.Text = "New"
        Me.cmdNewDistance.UseVisualStyleBackColor = True
        '
        'fraSearchObjective
        '
        Me.fraSearchObjective.Controls.Add(Me.lblRankBy)
        Me.fraSearchObjective.Controls.Add(Me.pnlSearchObj)
        Me.fraSearchObjective.Controls.Add(Me.cmbSearchObjective)
        Me.fraSearchObjective.Location = New System.Drawing.Point(3, 0)
        Me.fraSearchObjective.Name = "fraSearchObjective"
        Me.fraSearchObjective.Size = New System.Drawing.Size(393, 50)
        Me.fraSearchObjective.TabIndex = 52
        Me.fraSearchObjective.TabStop = False
        Me.fraSearchObjective.Text = "Search Objective"
        '
        'lblRankBy
        '
        Me.lblRankBy.Location = New System.Drawing.Point(6, 18)
        Me.lblRankBy.Name = "lblRankBy"
        Me.lblRankBy.Size = New System.Drawing.Size(100, 20)
        Me.lblRankBy.TabIndex = 88
        Me.lblRankBy.Text = "Search Objective:"
        Me.lblRankBy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSearchObj
        '
        Me.pnlSearchObj.Controls.Add(Me.optLowest)
        Me.pnlSearchObj.Controls.Add(Me.optHighest)
        Me.pnlSearchObj.Location = New System.Drawing.Point(231, 18)
        Me.pnlSearchObj.Name = "pnlSearchObj"
        Me.pnlSearchObj.Size = New System.Drawing.Size(156, 24)
        Me.pnlSearchObj.TabIndex = 90
        '
        'optLowest
        '
        Me.optLowest.AutoSize = True
        Me.optLowest.Location = New System.Drawing.Point(81, 2)
        Me.optLowest.Name = "optLowest"
        Me.optLowest.Size = New System.Drawing.Size(59, 17)
        Me.optLowest.TabIndex = 75
        Me.optLowest.Text = "Lowest"
        Me.optLowest.UseVisualStyleBackColor = True
        '
        'optHighest
        '
        Me.optHighest.AutoSize = True
        Me.optHighest.Checked = True
        Me.optHighest.Location = New System.Drawing.Point(7, 3)
        Me.optHighest.Name = "optHighest"
        Me.optHighest.Size = New System.Drawing.Size(61, 17)
        Me.optHighest.TabIndex = 74
        Me.optHighest.TabStop = True
        Me.optHighest.Text = "Highest"
        Me.optHighest.UseVisualStyleBackColor = True
        '
        'cmbSearchObjective
        '
        Me.cmbSearchObjective.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchObjective.FormattingEnabled = True
        Me.cmbSearchObjective.Location = New System.Drawing.Point(112, 19)
        Me.cmbSearchObjective.Name = "cmbSearchObjective"
        Me.cmbSearchObjective.Size = New System.Drawing.Size(88, 21)
        Me.cmbSearchObjective.TabIndex = 89
        '
        'frmOptionSearchSpace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 465)
        Me.Controls.Add(Me.fraSearchObjective)
        Me.Controls.Add(Me.fraDistances)
        Me.Controls.Add(Me.fraEquivalencies)
        Me.Controls.Add(Me.tdbSearchSpace)
        Me.Controls.Add(Me.fraSearchSettings)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.tdbEquivalencies)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmOptionSearchSpace"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Option Search Space Settings"
        Me.fraSearchSettings.ResumeLayout(False)
        Me.fraSearchSettings.PerformLayout()
        CType(Me.tdbSearchSpace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tdbEquivalencies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraEquivalencies.ResumeLayout(False)
        Me.fraDistances.ResumeLayout(False)
        Me.fraSearchObjective.ResumeLayout(False)
        Me.pnlSearchObj.ResumeLayout(False)
        Me.pnlSearchObj.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents lblExpRange As System.Windows.Forms.Label
    Friend WithEvents lblStrikeRange As System.Windows.Forms.Label
    Friend WithEvents lblStrikeMinus As System.Windows.Forms.Label
    Friend WithEvents lblStrikesMinus As System.Windows.Forms.Label
    Friend WithEvents txtStrikeMinOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblExpMinusExps As System.Windows.Forms.Label
    Friend WithEvents txtExpMinOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblExpMinus As System.Windows.Forms.Label
    Friend WithEvents lblExpPlusExps As System.Windows.Forms.Label
    Friend WithEvents txtExpMaxOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblExpPlus As System.Windows.Forms.Label
    Friend WithEvents lblStrikesPlus As System.Windows.Forms.Label
    Friend WithEvents txtStrikeMaxOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblStrikePlus As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
    Friend WithEvents fraSearchSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllowCrossATM As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowExpiration As System.Windows.Forms.CheckBox
    Friend WithEvents tdbSearchSpace As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents tdbEquivalencies As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents cmdNewEquivalency As System.Windows.Forms.Button
    Friend WithEvents fraEquivalencies As System.Windows.Forms.GroupBox
    Friend WithEvents fraDistances As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDeleteEquivalency As System.Windows.Forms.Button
    Friend WithEvents lstEquivalencies As System.Windows.Forms.ListBox
    Friend WithEvents lstDistances As System.Windows.Forms.ListBox
    Friend WithEvents cmdDeleteDistance As System.Windows.Forms.Button
    Friend WithEvents cmdNewDistance As System.Windows.Forms.Button
    Friend WithEvents fraSearchObjective As System.Windows.Forms.GroupBox
    Friend WithEvents lblRankBy As System.Windows.Forms.Label
    Friend WithEvents pnlSearchObj As System.Windows.Forms.Panel
    Friend WithEvents optLowest As System.Windows.Forms.RadioButton
    Friend WithEvents optHighest As System.Windows.Forms.RadioButton
    Friend WithEvents cmbSearchObjective As System.Windows.Forms.ComboBox
End Class
