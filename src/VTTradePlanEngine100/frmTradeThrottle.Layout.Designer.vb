Partial Class frmTradeThrottle
    Inherits DravoNo.frmBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdTrade = New System.Windows.Forms.Button
        Me.chkExitAll = New System.Windows.Forms.CheckBox
        Me.trkTotalAllocation = New System.Windows.Forms.TrackBar
        Me.trkLSRatio = New System.Windows.Forms.TrackBar
        Me.lblTotalAllocation = New System.Windows.Forms.Label
        Me.lblPerTradeAllocation = New System.Windows.Forms.Label
        Me.chkAny = New System.Windows.Forms.CheckBox
        Me.txtTotalAllocation = New System.Windows.Forms.TextBox
        Me.chkFormingSignal = New System.Windows.Forms.CheckBox
        Me.chkNewSignal = New System.Windows.Forms.CheckBox
        Me.chkReinforcingSignal = New System.Windows.Forms.CheckBox
        Me.chkInSignal = New System.Windows.Forms.CheckBox
        Me.chkPattern = New System.Windows.Forms.CheckBox
        Me.chkRequireSignal = New System.Windows.Forms.CheckBox
        Me.chkRequirePattern = New System.Windows.Forms.CheckBox
        Me.lblZeroMargin = New System.Windows.Forms.Label
        Me.trkChoke = New System.Windows.Forms.TrackBar
        Me.lblBars = New System.Windows.Forms.Label
        Me.txtInBars = New System.Windows.Forms.TextBox
        Me.lblLSRatio = New System.Windows.Forms.Label
        Me.lblLSStatus = New System.Windows.Forms.Label
        Me.lbl10 = New System.Windows.Forms.Label
        Me.lbl11 = New System.Windows.Forms.Label
        Me.lbl12 = New System.Windows.Forms.Label
        Me.lbl13 = New System.Windows.Forms.Label
        Me.lbl01 = New System.Windows.Forms.Label
        Me.lbl31 = New System.Windows.Forms.Label
        Me.lbl21 = New System.Windows.Forms.Label
        Me.lblChoke = New System.Windows.Forms.Label
        Me.lblDirection = New System.Windows.Forms.Label
        Me.chkGroupConf = New System.Windows.Forms.CheckBox
        Me.txtGroupSignals = New System.Windows.Forms.TextBox
        Me.lblChokeType = New System.Windows.Forms.Label
        Me.lblPercent3 = New System.Windows.Forms.Label
        Me.lblPercent4 = New System.Windows.Forms.Label
        Me.lblPercent5 = New System.Windows.Forms.Label
        Me.lblMaxChoke = New System.Windows.Forms.Label
        Me.lblMaxMargin = New System.Windows.Forms.Label
        Me.lblMinChoke = New System.Windows.Forms.Label
        Me.fraTradeThrottle = New System.Windows.Forms.GroupBox
        Me.pnlControls = New System.Windows.Forms.Panel
        Me.lblSettings = New System.Windows.Forms.Label
        Me.ctlDirection = New VTTradePlanEngine100.ctlThrottle
        Me.ctlChoke = New VTTradePlanEngine100.ctlThrottle
        Me.ctlMargin = New VTTradePlanEngine100.ctlThrottle
        Me.fraRequire = New System.Windows.Forms.GroupBox
        Me.fraAllowSignal = New System.Windows.Forms.GroupBox
        Me.chkUsePriority = New System.Windows.Forms.CheckBox
        Me.pnlInSignal = New System.Windows.Forms.Panel
        Me.lblInSignal = New System.Windows.Forms.Label
        Me.cmdUp = New System.Windows.Forms.Button
        Me.pnlPattern = New System.Windows.Forms.Panel
        Me.lblPatterns = New System.Windows.Forms.Label
        Me.cmdDown = New System.Windows.Forms.Button
        Me.pnlReinforcing = New System.Windows.Forms.Panel
        Me.lblReinforcing = New System.Windows.Forms.Label
        Me.pnlNew = New System.Windows.Forms.Panel
        Me.lblNew = New System.Windows.Forms.Label
        Me.pnlForming = New System.Windows.Forms.Panel
        Me.lblForming = New System.Windows.Forms.Label
        Me.cmdChoke = New System.Windows.Forms.Button
        Me.lblctlThrottleOrders = New System.Windows.Forms.Label
        Me.cmdUseAvailableBP = New System.Windows.Forms.Button
        Me.nudBPperTrade = New System.Windows.Forms.NumericUpDown
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.sbStatus = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblExpLS = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblMargin = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblTradePlan = New System.Windows.Forms.Label
        Me.cmbTradeplan = New System.Windows.Forms.ComboBox
        CType(Me.trkTotalAllocation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkLSRatio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkChoke, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraTradeThrottle.SuspendLayout()
        Me.pnlControls.SuspendLayout()
        Me.fraRequire.SuspendLayout()
        Me.fraAllowSignal.SuspendLayout()
        Me.pnlInSignal.SuspendLayout()
        Me.pnlPattern.SuspendLayout()
        Me.pnlReinforcing.SuspendLayout()
        Me.pnlNew.SuspendLayout()
        Me.pnlForming.SuspendLayout()
        CType(Me.nudBPperTrade, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sbStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(153, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(130, 24)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "EXIT Trades"
        '
        'cmdTrade
        '
        Me.cmdTrade.Location = New System.Drawing.Point(10, 4)
        Me.cmdTrade.Name = "cmdTrade"
        Me.cmdTrade.Size = New System.Drawing.Size(130, 24)
        Me.cmdTrade.TabIndex = 2
        Me.cmdTrade.Text = "ENTER Trades"
        '
        'chkExitAll
        '
        Me.chkExitAll.AutoSize = True
        Me.chkExitAll.Location = New System.Drawing.Point(309, 9)
        Me.chkExitAll.Name = "chkExitAll"
        Me.chkExitAll.Size = New System.Drawing.Size(65, 17)
        Me.chkExitAll.TabIndex = 16
        Me.chkExitAll.Text = "Exit ALL"
        Me.chkExitAll.UseVisualStyleBackColor = True
        '
        'trkTotalAllocation
        '
        Me.trkTotalAllocation.AutoSize = False
        Me.trkTotalAllocation.Cursor = System.Windows.Forms.Cursors.Default
        Me.trkTotalAllocation.Location = New System.Drawing.Point(80, 56)
        Me.trkTotalAllocation.Maximum = 100
        Me.trkTotalAllocation.Name = "trkTotalAllocation"
        Me.trkTotalAllocation.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkTotalAllocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.trkTotalAllocation.Size = New System.Drawing.Size(31, 195)
        Me.trkTotalAllocation.TabIndex = 8
        Me.trkTotalAllocation.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkTotalAllocation.Value = 50
        '
        'trkLSRatio
        '
        Me.trkLSRatio.AutoSize = False
        Me.trkLSRatio.Cursor = System.Windows.Forms.Cursors.Default
        Me.trkLSRatio.LargeChange = 1
        Me.trkLSRatio.Location = New System.Drawing.Point(2, 58)
        Me.trkLSRatio.Maximum = 6
        Me.trkLSRatio.Name = "trkLSRatio"
        Me.trkLSRatio.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkLSRatio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.trkLSRatio.Size = New System.Drawing.Size(40, 193)
        Me.trkLSRatio.TabIndex = 35
        Me.trkLSRatio.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkLSRatio.Value = 3
        '
        'lblTotalAllocation
        '
        Me.lblTotalAllocation.Location = New System.Drawing.Point(81, 1)
        Me.lblTotalAllocation.Name = "lblTotalAllocation"
        Me.lblTotalAllocation.Size = New System.Drawing.Size(30, 17)
        Me.lblTotalAllocation.TabIndex = 0
        Me.lblTotalAllocation.Text = "BP:"
        '
        'lblPerTradeAllocation
        '
        Me.lblPerTradeAllocation.AutoSize = True
        Me.lblPerTradeAllocation.Location = New System.Drawing.Point(228, 37)
        Me.lblPerTradeAllocation.Name = "lblPerTradeAllocation"
        Me.lblPerTradeAllocation.Size = New System.Drawing.Size(74, 13)
        Me.lblPerTradeAllocation.TabIndex = 2
        Me.lblPerTradeAllocation.Text = "BP % / Trade:"
        '
        'chkAny
        '
        Me.chkAny.AutoSize = True
        Me.chkAny.Location = New System.Drawing.Point(6, 23)
        Me.chkAny.Name = "chkAny"
        Me.chkAny.Size = New System.Drawing.Size(44, 17)
        Me.chkAny.TabIndex = 4
        Me.chkAny.Text = "Any"
        Me.chkAny.UseVisualStyleBackColor = True
        '
        'txtTotalAllocation
        '
        Me.txtTotalAllocation.Enabled = False
        Me.txtTotalAllocation.Location = New System.Drawing.Point(74, 21)
        Me.txtTotalAllocation.MaxLength = 10
        Me.txtTotalAllocation.Name = "txtTotalAllocation"
        Me.txtTotalAllocation.Size = New System.Drawing.Size(40, 20)
        Me.txtTotalAllocation.TabIndex = 6
        Me.txtTotalAllocation.Text = "50"
        Me.txtTotalAllocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'chkFormingSignal
        '
        Me.chkFormingSignal.Checked = True
        Me.chkFormingSignal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFormingSignal.Location = New System.Drawing.Point(3, 3)
        Me.chkFormingSignal.Name = "chkFormingSignal"
        Me.chkFormingSignal.Size = New System.Drawing.Size(16, 17)
        Me.chkFormingSignal.TabIndex = 9
        Me.chkFormingSignal.Text = "Forming"
        Me.chkFormingSignal.UseVisualStyleBackColor = True
        '
        'chkNewSignal
        '
        Me.chkNewSignal.Checked = True
        Me.chkNewSignal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewSignal.Location = New System.Drawing.Point(3, 3)
        Me.chkNewSignal.Name = "chkNewSignal"
        Me.chkNewSignal.Size = New System.Drawing.Size(16, 17)
        Me.chkNewSignal.TabIndex = 10
        Me.chkNewSignal.Text = "New"
        Me.chkNewSignal.UseVisualStyleBackColor = True
        '
        'chkReinforcingSignal
        '
        Me.chkReinforcingSignal.Location = New System.Drawing.Point(3, 3)
        Me.chkReinforcingSignal.Name = "chkReinforcingSignal"
        Me.chkReinforcingSignal.Size = New System.Drawing.Size(16, 17)
        Me.chkReinforcingSignal.TabIndex = 11
        Me.chkReinforcingSignal.Text = "Reinforcing"
        Me.chkReinforcingSignal.UseVisualStyleBackColor = True
        '
        'chkInSignal
        '
        Me.chkInSignal.Location = New System.Drawing.Point(3, 3)
        Me.chkInSignal.Name = "chkInSignal"
        Me.chkInSignal.Size = New System.Drawing.Size(16, 17)
        Me.chkInSignal.TabIndex = 12
        Me.chkInSignal.Text = "In <="
        Me.chkInSignal.UseVisualStyleBackColor = True
        '
        'chkPattern
        '
        Me.chkPattern.Location = New System.Drawing.Point(3, 3)
        Me.chkPattern.Name = "chkPattern"
        Me.chkPattern.Size = New System.Drawing.Size(16, 17)
        Me.chkPattern.TabIndex = 13
        Me.chkPattern.Text = "Chart Pattern"
        Me.chkPattern.UseVisualStyleBackColor = True
        '
        'chkRequireSignal
        '
        Me.chkRequireSignal.AutoSize = True
        Me.chkRequireSignal.Location = New System.Drawing.Point(6, 19)
        Me.chkRequireSignal.Name = "chkRequireSignal"
        Me.chkRequireSignal.Size = New System.Drawing.Size(94, 17)
        Me.chkRequireSignal.TabIndex = 14
        Me.chkRequireSignal.Text = "Trading Signal"
        Me.chkRequireSignal.UseVisualStyleBackColor = True
        '
        'chkRequirePattern
        '
        Me.chkRequirePattern.AutoSize = True
        Me.chkRequirePattern.Location = New System.Drawing.Point(6, 42)
        Me.chkRequirePattern.Name = "chkRequirePattern"
        Me.chkRequirePattern.Size = New System.Drawing.Size(88, 17)
        Me.chkRequirePattern.TabIndex = 15
        Me.chkRequirePattern.Text = "Chart Pattern"
        Me.chkRequirePattern.UseVisualStyleBackColor = True
        '
        'lblZeroMargin
        '
        Me.lblZeroMargin.Location = New System.Drawing.Point(81, 252)
        Me.lblZeroMargin.Name = "lblZeroMargin"
        Me.lblZeroMargin.Size = New System.Drawing.Size(49, 17)
        Me.lblZeroMargin.TabIndex = 18
        Me.lblZeroMargin.Text = "0         %"
        '
        'trkChoke
        '
        Me.trkChoke.AutoSize = False
        Me.trkChoke.Cursor = System.Windows.Forms.Cursors.Default
        Me.trkChoke.Location = New System.Drawing.Point(158, 56)
        Me.trkChoke.Maximum = 1000
        Me.trkChoke.Name = "trkChoke"
        Me.trkChoke.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trkChoke.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.trkChoke.Size = New System.Drawing.Size(40, 195)
        Me.trkChoke.TabIndex = 22
        Me.trkChoke.TickStyle = System.Windows.Forms.TickStyle.None
        Me.trkChoke.Value = 1000
        '
        'lblBars
        '
        Me.lblBars.AutoSize = True
        Me.lblBars.Location = New System.Drawing.Point(97, 3)
        Me.lblBars.Name = "lblBars"
        Me.lblBars.Size = New System.Drawing.Size(27, 13)
        Me.lblBars.TabIndex = 23
        Me.lblBars.Text = "bars"
        '
        'txtInBars
        '
        Me.txtInBars.Location = New System.Drawing.Point(55, 1)
        Me.txtInBars.MaxLength = 3
        Me.txtInBars.Name = "txtInBars"
        Me.txtInBars.Size = New System.Drawing.Size(40, 20)
        Me.txtInBars.TabIndex = 24
        Me.txtInBars.Text = "2"
        Me.txtInBars.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblLSRatio
        '
        Me.lblLSRatio.Location = New System.Drawing.Point(22, 43)
        Me.lblLSRatio.Name = "lblLSRatio"
        Me.lblLSRatio.Size = New System.Drawing.Size(32, 17)
        Me.lblLSRatio.TabIndex = 33
        Me.lblLSRatio.Text = "L:S"
        '
        'lblLSStatus
        '
        Me.lblLSStatus.Location = New System.Drawing.Point(3, 252)
        Me.lblLSStatus.Name = "lblLSStatus"
        Me.lblLSStatus.Size = New System.Drawing.Size(72, 17)
        Me.lblLSStatus.TabIndex = 34
        Me.lblLSStatus.Text = "L: 0; S: 0"
        '
        'lbl10
        '
        Me.lbl10.Location = New System.Drawing.Point(22, 64)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(32, 17)
        Me.lbl10.TabIndex = 36
        Me.lbl10.Text = "1:0"
        '
        'lbl11
        '
        Me.lbl11.Location = New System.Drawing.Point(22, 145)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(32, 17)
        Me.lbl11.TabIndex = 37
        Me.lbl11.Text = "1:1"
        '
        'lbl12
        '
        Me.lbl12.Location = New System.Drawing.Point(22, 172)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.Size = New System.Drawing.Size(32, 17)
        Me.lbl12.TabIndex = 38
        Me.lbl12.Text = "1:2"
        '
        'lbl13
        '
        Me.lbl13.Location = New System.Drawing.Point(22, 199)
        Me.lbl13.Name = "lbl13"
        Me.lbl13.Size = New System.Drawing.Size(32, 17)
        Me.lbl13.TabIndex = 39
        Me.lbl13.Text = "1:3"
        '
        'lbl01
        '
        Me.lbl01.Location = New System.Drawing.Point(22, 226)
        Me.lbl01.Name = "lbl01"
        Me.lbl01.Size = New System.Drawing.Size(32, 17)
        Me.lbl01.TabIndex = 40
        Me.lbl01.Text = "0:1"
        '
        'lbl31
        '
        Me.lbl31.Location = New System.Drawing.Point(22, 91)
        Me.lbl31.Name = "lbl31"
        Me.lbl31.Size = New System.Drawing.Size(32, 17)
        Me.lbl31.TabIndex = 41
        Me.lbl31.Text = "3:1"
        '
        'lbl21
        '
        Me.lbl21.Location = New System.Drawing.Point(22, 118)
        Me.lbl21.Name = "lbl21"
        Me.lbl21.Size = New System.Drawing.Size(32, 17)
        Me.lbl21.TabIndex = 42
        Me.lbl21.Text = "2:1"
        '
        'lblChoke
        '
        Me.lblChoke.Location = New System.Drawing.Point(146, 1)
        Me.lblChoke.Name = "lblChoke"
        Me.lblChoke.Size = New System.Drawing.Size(45, 17)
        Me.lblChoke.TabIndex = 43
        Me.lblChoke.Text = "Choke:"
        '
        'lblDirection
        '
        Me.lblDirection.Location = New System.Drawing.Point(3, 1)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(64, 17)
        Me.lblDirection.TabIndex = 47
        Me.lblDirection.Text = "Direction:"
        '
        'chkGroupConf
        '
        Me.chkGroupConf.AutoSize = True
        Me.chkGroupConf.Location = New System.Drawing.Point(6, 63)
        Me.chkGroupConf.Name = "chkGroupConf"
        Me.chkGroupConf.Size = New System.Drawing.Size(125, 17)
        Me.chkGroupConf.TabIndex = 48
        Me.chkGroupConf.Text = "Group Confirmation >"
        Me.chkGroupConf.UseVisualStyleBackColor = True
        '
        'txtGroupSignals
        '
        Me.txtGroupSignals.Location = New System.Drawing.Point(134, 60)
        Me.txtGroupSignals.MaxLength = 3
        Me.txtGroupSignals.Name = "txtGroupSignals"
        Me.txtGroupSignals.Size = New System.Drawing.Size(40, 20)
        Me.txtGroupSignals.TabIndex = 49
        Me.txtGroupSignals.Text = "2"
        Me.txtGroupSignals.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblChokeType
        '
        Me.lblChokeType.AutoSize = True
        Me.lblChokeType.Location = New System.Drawing.Point(185, 24)
        Me.lblChokeType.Name = "lblChokeType"
        Me.lblChokeType.Size = New System.Drawing.Size(19, 13)
        Me.lblChokeType.TabIndex = 53
        Me.lblChokeType.Text = "FL"
        '
        'lblPercent3
        '
        Me.lblPercent3.Location = New System.Drawing.Point(117, 43)
        Me.lblPercent3.Name = "lblPercent3"
        Me.lblPercent3.Size = New System.Drawing.Size(15, 17)
        Me.lblPercent3.TabIndex = 54
        Me.lblPercent3.Text = "%"
        '
        'lblPercent4
        '
        Me.lblPercent4.AutoSize = True
        Me.lblPercent4.Location = New System.Drawing.Point(185, 43)
        Me.lblPercent4.Name = "lblPercent4"
        Me.lblPercent4.Size = New System.Drawing.Size(15, 13)
        Me.lblPercent4.TabIndex = 55
        Me.lblPercent4.Text = "%"
        '
        'lblPercent5
        '
        Me.lblPercent5.AutoSize = True
        Me.lblPercent5.Location = New System.Drawing.Point(185, 252)
        Me.lblPercent5.Name = "lblPercent5"
        Me.lblPercent5.Size = New System.Drawing.Size(15, 13)
        Me.lblPercent5.TabIndex = 56
        Me.lblPercent5.Text = "%"
        '
        'lblMaxChoke
        '
        Me.lblMaxChoke.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblMaxChoke.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxChoke.Location = New System.Drawing.Point(146, 43)
        Me.lblMaxChoke.Name = "lblMaxChoke"
        Me.lblMaxChoke.Size = New System.Drawing.Size(41, 17)
        Me.lblMaxChoke.TabIndex = 57
        Me.lblMaxChoke.Text = "3"
        Me.lblMaxChoke.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMaxMargin
        '
        Me.lblMaxMargin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblMaxMargin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxMargin.Location = New System.Drawing.Point(73, 43)
        Me.lblMaxMargin.Name = "lblMaxMargin"
        Me.lblMaxMargin.Size = New System.Drawing.Size(41, 17)
        Me.lblMaxMargin.TabIndex = 58
        Me.lblMaxMargin.Text = "100"
        Me.lblMaxMargin.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMinChoke
        '
        Me.lblMinChoke.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblMinChoke.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinChoke.Location = New System.Drawing.Point(146, 252)
        Me.lblMinChoke.Name = "lblMinChoke"
        Me.lblMinChoke.Size = New System.Drawing.Size(41, 17)
        Me.lblMinChoke.TabIndex = 59
        Me.lblMinChoke.Text = "0"
        Me.lblMinChoke.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraTradeThrottle
        '
        Me.fraTradeThrottle.Controls.Add(Me.pnlControls)
        Me.fraTradeThrottle.Location = New System.Drawing.Point(4, 57)
        Me.fraTradeThrottle.Name = "fraTradeThrottle"
        Me.fraTradeThrottle.Size = New System.Drawing.Size(398, 289)
        Me.fraTradeThrottle.TabIndex = 0
        Me.fraTradeThrottle.TabStop = False
        Me.fraTradeThrottle.Text = "Trade Throttle Controls"
        '
        'pnlControls
        '
        Me.pnlControls.Controls.Add(Me.lblSettings)
        Me.pnlControls.Controls.Add(Me.ctlDirection)
        Me.pnlControls.Controls.Add(Me.lblDirection)
        Me.pnlControls.Controls.Add(Me.ctlChoke)
        Me.pnlControls.Controls.Add(Me.ctlMargin)
        Me.pnlControls.Controls.Add(Me.trkTotalAllocation)
        Me.pnlControls.Controls.Add(Me.fraRequire)
        Me.pnlControls.Controls.Add(Me.lblTotalAllocation)
        Me.pnlControls.Controls.Add(Me.fraAllowSignal)
        Me.pnlControls.Controls.Add(Me.chkAny)
        Me.pnlControls.Controls.Add(Me.cmdChoke)
        Me.pnlControls.Controls.Add(Me.txtTotalAllocation)
        Me.pnlControls.Controls.Add(Me.lblMinChoke)
        Me.pnlControls.Controls.Add(Me.lblZeroMargin)
        Me.pnlControls.Controls.Add(Me.lblMaxMargin)
        Me.pnlControls.Controls.Add(Me.lblMaxChoke)
        Me.pnlControls.Controls.Add(Me.trkChoke)
        Me.pnlControls.Controls.Add(Me.lblPercent5)
        Me.pnlControls.Controls.Add(Me.lblLSRatio)
        Me.pnlControls.Controls.Add(Me.lblPercent4)
        Me.pnlControls.Controls.Add(Me.lblLSStatus)
        Me.pnlControls.Controls.Add(Me.lblPercent3)
        Me.pnlControls.Controls.Add(Me.lbl10)
        Me.pnlControls.Controls.Add(Me.lblChokeType)
        Me.pnlControls.Controls.Add(Me.lbl11)
        Me.pnlControls.Controls.Add(Me.lbl12)
        Me.pnlControls.Controls.Add(Me.lblChoke)
        Me.pnlControls.Controls.Add(Me.lbl13)
        Me.pnlControls.Controls.Add(Me.lbl21)
        Me.pnlControls.Controls.Add(Me.lbl01)
        Me.pnlControls.Controls.Add(Me.lbl31)
        Me.pnlControls.Controls.Add(Me.trkLSRatio)
        Me.pnlControls.Location = New System.Drawing.Point(6, 13)
        Me.pnlControls.Name = "pnlControls"
        Me.pnlControls.Size = New System.Drawing.Size(389, 270)
        Me.pnlControls.TabIndex = 77
        '
        'lblSettings
        '
        Me.lblSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSettings.Location = New System.Drawing.Point(333, 1)
        Me.lblSettings.Name = "lblSettings"
        Me.lblSettings.Size = New System.Drawing.Size(52, 17)
        Me.lblSettings.TabIndex = 78
        Me.lblSettings.Text = "Settings"
        Me.lblSettings.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ctlDirection
        '
        Me.ctlDirection.ExpectedValue = 155
        Me.ctlDirection.LineVisible = False
        Me.ctlDirection.Location = New System.Drawing.Point(42, 66)
        Me.ctlDirection.MeterHeight = 175
        Me.ctlDirection.Name = "ctlDirection"
        Me.ctlDirection.Size = New System.Drawing.Size(14, 180)
        Me.ctlDirection.TabIndex = 77
        Me.ctlDirection.Value1FillColor = System.Drawing.Color.Green
        Me.ctlDirection.Value1Height = 20
        Me.ctlDirection.Value1Top = 125
        Me.ctlDirection.Value2FillColor = System.Drawing.Color.Red
        Me.ctlDirection.Value2Height = 10
        Me.ctlDirection.Value2Top = 105
        Me.ctlDirection.Value3FillColor = System.Drawing.Color.Yellow
        Me.ctlDirection.Value3Height = 10
        Me.ctlDirection.Value3Top = 85
        Me.ctlDirection.Value3Visible = False
        '
        'ctlChoke
        '
        Me.ctlChoke.ExpectedValue = 155
        Me.ctlChoke.LineVisible = True
        Me.ctlChoke.Location = New System.Drawing.Point(179, 66)
        Me.ctlChoke.MeterHeight = 175
        Me.ctlChoke.Name = "ctlChoke"
        Me.ctlChoke.Size = New System.Drawing.Size(14, 180)
        Me.ctlChoke.TabIndex = 76
        Me.ctlChoke.Value1FillColor = System.Drawing.Color.Green
        Me.ctlChoke.Value1Height = 20
        Me.ctlChoke.Value1Top = 125
        Me.ctlChoke.Value2FillColor = System.Drawing.Color.Red
        Me.ctlChoke.Value2Height = 10
        Me.ctlChoke.Value2Top = 105
        Me.ctlChoke.Value3FillColor = System.Drawing.Color.Yellow
        Me.ctlChoke.Value3Height = 10
        Me.ctlChoke.Value3Top = 85
        Me.ctlChoke.Value3Visible = False
        '
        'ctlMargin
        '
        Me.ctlMargin.ExpectedValue = 155
        Me.ctlMargin.LineVisible = True
        Me.ctlMargin.Location = New System.Drawing.Point(102, 66)
        Me.ctlMargin.MeterHeight = 175
        Me.ctlMargin.Name = "ctlMargin"
        Me.ctlMargin.Size = New System.Drawing.Size(16, 180)
        Me.ctlMargin.TabIndex = 75
        Me.ctlMargin.Value1FillColor = System.Drawing.Color.Blue
        Me.ctlMargin.Value1Height = 20
        Me.ctlMargin.Value1Top = 125
        Me.ctlMargin.Value2FillColor = System.Drawing.Color.Gray
        Me.ctlMargin.Value2Height = 10
        Me.ctlMargin.Value2Top = 105
        Me.ctlMargin.Value3FillColor = System.Drawing.Color.Yellow
        Me.ctlMargin.Value3Height = 10
        Me.ctlMargin.Value3Top = 85
        Me.ctlMargin.Value3Visible = True
        '
        'fraRequire
        '
        Me.fraRequire.Controls.Add(Me.chkRequireSignal)
        Me.fraRequire.Controls.Add(Me.chkRequirePattern)
        Me.fraRequire.Controls.Add(Me.chkGroupConf)
        Me.fraRequire.Controls.Add(Me.txtGroupSignals)
        Me.fraRequire.Location = New System.Drawing.Point(204, 184)
        Me.fraRequire.Name = "fraRequire"
        Me.fraRequire.Size = New System.Drawing.Size(180, 83)
        Me.fraRequire.TabIndex = 71
        Me.fraRequire.TabStop = False
        Me.fraRequire.Text = "Requirements"
        '
        'fraAllowSignal
        '
        Me.fraAllowSignal.Controls.Add(Me.chkUsePriority)
        Me.fraAllowSignal.Controls.Add(Me.pnlInSignal)
        Me.fraAllowSignal.Controls.Add(Me.cmdUp)
        Me.fraAllowSignal.Controls.Add(Me.pnlPattern)
        Me.fraAllowSignal.Controls.Add(Me.cmdDown)
        Me.fraAllowSignal.Controls.Add(Me.pnlReinforcing)
        Me.fraAllowSignal.Controls.Add(Me.pnlNew)
        Me.fraAllowSignal.Controls.Add(Me.pnlForming)
        Me.fraAllowSignal.Location = New System.Drawing.Point(204, 19)
        Me.fraAllowSignal.Name = "fraAllowSignal"
        Me.fraAllowSignal.Size = New System.Drawing.Size(180, 160)
        Me.fraAllowSignal.TabIndex = 70
        Me.fraAllowSignal.TabStop = False
        Me.fraAllowSignal.Text = "Allow Signal"
        '
        'chkUsePriority
        '
        Me.chkUsePriority.AutoSize = True
        Me.chkUsePriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUsePriority.Location = New System.Drawing.Point(32, 137)
        Me.chkUsePriority.Name = "chkUsePriority"
        Me.chkUsePriority.Size = New System.Drawing.Size(78, 17)
        Me.chkUsePriority.TabIndex = 70
        Me.chkUsePriority.Text = "Use Priority"
        Me.chkUsePriority.UseVisualStyleBackColor = True
        '
        'pnlInSignal
        '
        Me.pnlInSignal.Controls.Add(Me.lblInSignal)
        Me.pnlInSignal.Controls.Add(Me.chkInSignal)
        Me.pnlInSignal.Controls.Add(Me.lblBars)
        Me.pnlInSignal.Controls.Add(Me.txtInBars)
        Me.pnlInSignal.Location = New System.Drawing.Point(6, 85)
        Me.pnlInSignal.Name = "pnlInSignal"
        Me.pnlInSignal.Size = New System.Drawing.Size(170, 22)
        Me.pnlInSignal.TabIndex = 69
        '
        'lblInSignal
        '
        Me.lblInSignal.AutoSize = True
        Me.lblInSignal.Location = New System.Drawing.Point(23, 4)
        Me.lblInSignal.Name = "lblInSignal"
        Me.lblInSignal.Size = New System.Drawing.Size(31, 13)
        Me.lblInSignal.TabIndex = 25
        Me.lblInSignal.Text = "In <="
        '
        'cmdUp
        '
        Me.cmdUp.Enabled = False
        Me.cmdUp.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUp.Location = New System.Drawing.Point(126, 132)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(24, 24)
        Me.cmdUp.TabIndex = 64
        '
        'pnlPattern
        '
        Me.pnlPattern.Controls.Add(Me.lblPatterns)
        Me.pnlPattern.Controls.Add(Me.chkPattern)
        Me.pnlPattern.Location = New System.Drawing.Point(6, 109)
        Me.pnlPattern.Name = "pnlPattern"
        Me.pnlPattern.Size = New System.Drawing.Size(170, 22)
        Me.pnlPattern.TabIndex = 69
        '
        'lblPatterns
        '
        Me.lblPatterns.AutoSize = True
        Me.lblPatterns.Location = New System.Drawing.Point(23, 4)
        Me.lblPatterns.Name = "lblPatterns"
        Me.lblPatterns.Size = New System.Drawing.Size(74, 13)
        Me.lblPatterns.TabIndex = 14
        Me.lblPatterns.Text = "Chart Patterns"
        '
        'cmdDown
        '
        Me.cmdDown.Enabled = False
        Me.cmdDown.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDown.Location = New System.Drawing.Point(150, 132)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(24, 24)
        Me.cmdDown.TabIndex = 65
        '
        'pnlReinforcing
        '
        Me.pnlReinforcing.Controls.Add(Me.lblReinforcing)
        Me.pnlReinforcing.Controls.Add(Me.chkReinforcingSignal)
        Me.pnlReinforcing.Location = New System.Drawing.Point(6, 61)
        Me.pnlReinforcing.Name = "pnlReinforcing"
        Me.pnlReinforcing.Size = New System.Drawing.Size(170, 22)
        Me.pnlReinforcing.TabIndex = 69
        '
        'lblReinforcing
        '
        Me.lblReinforcing.AutoSize = True
        Me.lblReinforcing.Location = New System.Drawing.Point(23, 4)
        Me.lblReinforcing.Name = "lblReinforcing"
        Me.lblReinforcing.Size = New System.Drawing.Size(61, 13)
        Me.lblReinforcing.TabIndex = 12
        Me.lblReinforcing.Text = "Reinforcing"
        '
        'pnlNew
        '
        Me.pnlNew.Controls.Add(Me.lblNew)
        Me.pnlNew.Controls.Add(Me.chkNewSignal)
        Me.pnlNew.Location = New System.Drawing.Point(6, 13)
        Me.pnlNew.Name = "pnlNew"
        Me.pnlNew.Size = New System.Drawing.Size(170, 22)
        Me.pnlNew.TabIndex = 68
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.Location = New System.Drawing.Point(23, 4)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(29, 13)
        Me.lblNew.TabIndex = 11
        Me.lblNew.Text = "New"
        '
        'pnlForming
        '
        Me.pnlForming.Controls.Add(Me.lblForming)
        Me.pnlForming.Controls.Add(Me.chkFormingSignal)
        Me.pnlForming.Location = New System.Drawing.Point(6, 37)
        Me.pnlForming.Name = "pnlForming"
        Me.pnlForming.Size = New System.Drawing.Size(170, 22)
        Me.pnlForming.TabIndex = 69
        '
        'lblForming
        '
        Me.lblForming.AutoSize = True
        Me.lblForming.Location = New System.Drawing.Point(23, 4)
        Me.lblForming.Name = "lblForming"
        Me.lblForming.Size = New System.Drawing.Size(44, 13)
        Me.lblForming.TabIndex = 12
        Me.lblForming.Text = "Forming"
        '
        'cmdChoke
        '
        Me.cmdChoke.Location = New System.Drawing.Point(147, 21)
        Me.cmdChoke.Name = "cmdChoke"
        Me.cmdChoke.Size = New System.Drawing.Size(40, 20)
        Me.cmdChoke.TabIndex = 66
        '
        'lblctlThrottleOrders
        '
        Me.lblctlThrottleOrders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblctlThrottleOrders.Location = New System.Drawing.Point(4, 57)
        Me.lblctlThrottleOrders.Name = "lblctlThrottleOrders"
        Me.lblctlThrottleOrders.Size = New System.Drawing.Size(398, 281)
        Me.lblctlThrottleOrders.TabIndex = 77
        Me.lblctlThrottleOrders.Visible = False
        '
        'cmdUseAvailableBP
        '
        Me.cmdUseAvailableBP.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUseAvailableBP.Image = My.Resources.Resources.Throttle
        Me.cmdUseAvailableBP.Location = New System.Drawing.Point(364, 32)
        Me.cmdUseAvailableBP.Name = "cmdUseAvailableBP"
        Me.cmdUseAvailableBP.Size = New System.Drawing.Size(30, 24)
        Me.cmdUseAvailableBP.TabIndex = 74
        '
        'nudBPperTrade
        '
        Me.nudBPperTrade.Location = New System.Drawing.Point(308, 35)
        Me.nudBPperTrade.Name = "nudBPperTrade"
        Me.nudBPperTrade.Size = New System.Drawing.Size(50, 20)
        Me.nudBPperTrade.TabIndex = 73
        Me.nudBPperTrade.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudBPperTrade.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'sbStatus
        '
        Me.sbStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.lblExpLS, Me.lblMargin})
        Me.sbStatus.Location = New System.Drawing.Point(0, 348)
        Me.sbStatus.Name = "sbStatus"
        Me.sbStatus.Size = New System.Drawing.Size(405, 22)
        Me.sbStatus.SizingGrip = False
        Me.sbStatus.TabIndex = 17
        Me.sbStatus.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'lblExpLS
        '
        Me.lblExpLS.Name = "lblExpLS"
        Me.lblExpLS.Size = New System.Drawing.Size(0, 17)
        '
        'lblMargin
        '
        Me.lblMargin.Name = "lblMargin"
        Me.lblMargin.Size = New System.Drawing.Size(24, 17)
        Me.lblMargin.Text = "BP:"
        '
        'lblTradePlan
        '
        Me.lblTradePlan.AutoSize = True
        Me.lblTradePlan.Location = New System.Drawing.Point(7, 37)
        Me.lblTradePlan.Name = "lblTradePlan"
        Me.lblTradePlan.Size = New System.Drawing.Size(58, 13)
        Me.lblTradePlan.TabIndex = 75
        Me.lblTradePlan.Text = "Tradeplan:"
        '
        'cmbTradeplan
        '
        Me.cmbTradeplan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTradeplan.FormattingEnabled = True
        Me.cmbTradeplan.Location = New System.Drawing.Point(71, 33)
        Me.cmbTradeplan.Name = "cmbTradeplan"
        Me.cmbTradeplan.Size = New System.Drawing.Size(131, 21)
        Me.cmbTradeplan.TabIndex = 76
        '
        'frmTradeThrottle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(405, 370)
        Me.Controls.Add(Me.cmbTradeplan)
        Me.Controls.Add(Me.lblTradePlan)
        Me.Controls.Add(Me.sbStatus)
        Me.Controls.Add(Me.fraTradeThrottle)
        Me.Controls.Add(Me.chkExitAll)
        Me.Controls.Add(Me.cmdUseAvailableBP)
        Me.Controls.Add(Me.nudBPperTrade)
        Me.Controls.Add(Me.lblctlThrottleOrders)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdTrade)
        Me.Controls.Add(Me.lblPerTradeAllocation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmTradeThrottle"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trade Throttle"
        CType(Me.trkTotalAllocation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkLSRatio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkChoke, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTradeThrottle.ResumeLayout(False)
        Me.pnlControls.ResumeLayout(False)
        Me.pnlControls.PerformLayout()
        Me.fraRequire.ResumeLayout(False)
        Me.fraRequire.PerformLayout()
        Me.fraAllowSignal.ResumeLayout(False)
        Me.fraAllowSignal.PerformLayout()
        Me.pnlInSignal.ResumeLayout(False)
        Me.pnlInSignal.PerformLayout()
        Me.pnlPattern.ResumeLayout(False)
        Me.pnlPattern.PerformLayout()
        Me.pnlReinforcing.ResumeLayout(False)
        Me.pnlReinforcing.PerformLayout()
        Me.pnlNew.ResumeLayout(False)
        Me.pnlNew.PerformLayout()
        Me.pnlForming.ResumeLayout(False)
        Me.pnlForming.PerformLayout()
        CType(Me.nudBPperTrade, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sbStatus.ResumeLayout(False)
        Me.sbStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
