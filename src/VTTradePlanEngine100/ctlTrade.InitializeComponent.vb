Imports DravoNo

Partial Public Class ctlTrade
    Inherits DravoNo.ctlBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.fraCondition = New System.Windows.Forms.GroupBox()
        Me.cmdEditCondition = New System.Windows.Forms.Button()
        Me.cmbStops = New System.Windows.Forms.ComboBox()
        Me.lblLinkVirtualsInfo = New System.Windows.Forms.LinkLabel()
        Me.chkBrokerStop = New System.Windows.Forms.CheckBox()
        Me.cmbAccounts = New System.Windows.Forms.ComboBox()
        Me.lblAccount = New System.Windows.Forms.Label()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkQuickFixedLoss = New System.Windows.Forms.CheckBox()
        Me.txtQuickPercentFixedLoss = New System.Windows.Forms.TextBox()
        Me.lblQuickPercentFixedLoss = New System.Windows.Forms.Label()
        Me.fraQuickStops = New System.Windows.Forms.GroupBox()
        Me.txtQuickPercentTrailingProfit = New System.Windows.Forms.TextBox()
        Me.chkQuickTrailingProfit = New System.Windows.Forms.CheckBox()
        Me.lblQuickPointsFixedProfit = New System.Windows.Forms.Label()
        Me.txtQuickPercentFixedProfit = New System.Windows.Forms.TextBox()
        Me.chkQuickFixedProfit = New System.Windows.Forms.CheckBox()
        Me.lblQuickPercentTrailingProfit = New System.Windows.Forms.Label()
        Me.lblQuickPointsDownTrailing = New System.Windows.Forms.Label()
        Me.lblQuickPointsUpTrailing = New System.Windows.Forms.Label()
        Me.lblQuickPointsFixedAbove = New System.Windows.Forms.Label()
        Me.lblQuickPointsFixedBelow = New System.Windows.Forms.Label()
        Me.txtQuickPointsDownTrailing = New System.Windows.Forms.TextBox()
        Me.txtQuickPointsUpTrailing = New System.Windows.Forms.TextBox()
        Me.txtQuickPointsFixedAbove = New System.Windows.Forms.TextBox()
        Me.txtQuickPointsFixedBelow = New System.Windows.Forms.TextBox()
        Me.chkQuickDownTrailing = New System.Windows.Forms.CheckBox()
        Me.chkQuickUpTrailing = New System.Windows.Forms.CheckBox()
        Me.chkQuickFixedAbovePrice = New System.Windows.Forms.CheckBox()
        Me.chkQuickFixedBelowPrice = New System.Windows.Forms.CheckBox()
        Me.lblSymbol = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSubmit = New System.Windows.Forms.Button()
        Me.cmdExpandCollapse = New System.Windows.Forms.Button()
        Me.fraQuickStopsUnderlyer = New System.Windows.Forms.GroupBox()
        Me.ctlTradeOrders = New VTTradePlanEngine100.ctlTradeOrders()
        Me.ctlOrderQuick = New VTTradePlanEngine100.ctlOrderQuick()
        Me.ctlCurrentConditions = New VTTradePlanEngine100.ctlTradeConditions()
        Me.ctlNextConditions = New VTTradePlanEngine100.ctlTradeConditions()
        Me.ctlTradePositions = New VTTradePlanEngine100.ctlTradePositions()
        Me.fraCondition.SuspendLayout()
        Me.fraQuickStops.SuspendLayout()
        Me.fraQuickStopsUnderlyer.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraCondition
        '
        Me.fraCondition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraCondition.Controls.Add(Me.cmdEditCondition)
        Me.fraCondition.Controls.Add(Me.cmbStops)
        Me.fraCondition.Controls.Add(Me.lblLinkVirtualsInfo)
        Me.fraCondition.Controls.Add(Me.chkBrokerStop)
        Me.fraCondition.Location = New System.Drawing.Point(0, 69)
        Me.fraCondition.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.fraCondition.Name = "fraCondition"
        Me.fraCondition.Size = New System.Drawing.Size(635, 44)
        Me.fraCondition.TabIndex = 4
        Me.fraCondition.TabStop = False
        Me.fraCondition.Text = "Condition"
        '
        'cmdEditCondition
        '
        Me.cmdEditCondition.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditCondition.Location = New System.Drawing.Point(565, 14)
        Me.cmdEditCondition.Name = "cmdEditCondition"
        Me.cmdEditCondition.Size = New System.Drawing.Size(64, 24)
        Me.cmdEditCondition.TabIndex = 8
        Me.cmdEditCondition.Text = "Edit"
        '
        'cmbStops
        '
        Me.cmbStops.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStops.Location = New System.Drawing.Point(6, 16)
        Me.cmbStops.Name = "cmbStops"
        Me.cmbStops.Size = New System.Drawing.Size(234, 21)
        Me.cmbStops.TabIndex = 5
        '
        'lblLinkVirtualsInfo
        '
        Me.lblLinkVirtualsInfo.Location = New System.Drawing.Point(334, 20)
        Me.lblLinkVirtualsInfo.Name = "lblLinkVirtualsInfo"
        Me.lblLinkVirtualsInfo.Size = New System.Drawing.Size(129, 15)
        Me.lblLinkVirtualsInfo.TabIndex = 7
        Me.lblLinkVirtualsInfo.TabStop = True
        Me.lblLinkVirtualsInfo.Text = "about virtual conditions"
        '
        'chkBrokerStop
        '
        Me.chkBrokerStop.AutoSize = True
        Me.chkBrokerStop.Location = New System.Drawing.Point(248, 19)
        Me.chkBrokerStop.Name = "chkBrokerStop"
        Me.chkBrokerStop.Size = New System.Drawing.Size(82, 17)
        Me.chkBrokerStop.TabIndex = 6
        Me.chkBrokerStop.Text = "Broker Stop"
        Me.chkBrokerStop.UseVisualStyleBackColor = True
        '
        'cmbAccounts
        '
        Me.cmbAccounts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAccounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccounts.Location = New System.Drawing.Point(345, 3)
        Me.cmbAccounts.Name = "cmbAccounts"
        Me.cmbAccounts.Size = New System.Drawing.Size(144, 21)
        Me.cmbAccounts.TabIndex = 0
        '
        'lblAccount
        '
        Me.lblAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAccount.Location = New System.Drawing.Point(286, 6)
        Me.lblAccount.Name = "lblAccount"
        Me.lblAccount.Size = New System.Drawing.Size(57, 16)
        Me.lblAccount.TabIndex = 34
        Me.lblAccount.Text = "Account:"
        '
        'chkQuickFixedLoss
        '
        Me.chkQuickFixedLoss.AutoSize = True
        Me.chkQuickFixedLoss.Location = New System.Drawing.Point(4, 19)
        Me.chkQuickFixedLoss.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkQuickFixedLoss.Name = "chkQuickFixedLoss"
        Me.chkQuickFixedLoss.Size = New System.Drawing.Size(76, 17)
        Me.chkQuickFixedLoss.TabIndex = 13
        Me.chkQuickFixedLoss.Text = "Fixed Loss"
        Me.chkQuickFixedLoss.UseVisualStyleBackColor = True
        '
        'txtQuickPercentFixedLoss
        '
        Me.txtQuickPercentFixedLoss.Location = New System.Drawing.Point(129, 17)
        Me.txtQuickPercentFixedLoss.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtQuickPercentFixedLoss.MaxLength = 10
        Me.txtQuickPercentFixedLoss.Name = "txtQuickPercentFixedLoss"
        Me.txtQuickPercentFixedLoss.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPercentFixedLoss.TabIndex = 14
        '
        'lblQuickPercentFixedLoss
        '
        Me.lblQuickPercentFixedLoss.AutoSize = True
        Me.lblQuickPercentFixedLoss.Location = New System.Drawing.Point(170, 20)
        Me.lblQuickPercentFixedLoss.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblQuickPercentFixedLoss.Name = "lblQuickPercentFixedLoss"
        Me.lblQuickPercentFixedLoss.Size = New System.Drawing.Size(15, 13)
        Me.lblQuickPercentFixedLoss.TabIndex = 33
        Me.lblQuickPercentFixedLoss.Text = "%"
        '
        'fraQuickStops
        '
        Me.fraQuickStops.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraQuickStops.Controls.Add(Me.txtQuickPercentTrailingProfit)
        Me.fraQuickStops.Controls.Add(Me.chkQuickTrailingProfit)
        Me.fraQuickStops.Controls.Add(Me.lblQuickPointsFixedProfit)
        Me.fraQuickStops.Controls.Add(Me.txtQuickPercentFixedProfit)
        Me.fraQuickStops.Controls.Add(Me.chkQuickFixedProfit)
        Me.fraQuickStops.Controls.Add(Me.lblQuickPercentFixedLoss)
        Me.fraQuickStops.Controls.Add(Me.txtQuickPercentFixedLoss)
        Me.fraQuickStops.Controls.Add(Me.chkQuickFixedLoss)
        Me.fraQuickStops.Controls.Add(Me.lblQuickPercentTrailingProfit)
        Me.fraQuickStops.Location = New System.Drawing.Point(0, 264)
        Me.fraQuickStops.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.fraQuickStops.Name = "fraQuickStops"
        Me.fraQuickStops.Size = New System.Drawing.Size(635, 42)
        Me.fraQuickStops.TabIndex = 12
        Me.fraQuickStops.TabStop = False
        Me.fraQuickStops.Text = "Quick Stops (Position)"
        '
        'txtQuickPercentTrailingProfit
        '
        Me.txtQuickPercentTrailingProfit.Location = New System.Drawing.Point(576, 17)
        Me.txtQuickPercentTrailingProfit.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtQuickPercentTrailingProfit.MaxLength = 10
        Me.txtQuickPercentTrailingProfit.Name = "txtQuickPercentTrailingProfit"
        Me.txtQuickPercentTrailingProfit.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPercentTrailingProfit.TabIndex = 18
        '
        'chkQuickTrailingProfit
        '
        Me.chkQuickTrailingProfit.AutoSize = True
        Me.chkQuickTrailingProfit.Location = New System.Drawing.Point(437, 19)
        Me.chkQuickTrailingProfit.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.chkQuickTrailingProfit.Name = "chkQuickTrailingProfit"
        Me.chkQuickTrailingProfit.Size = New System.Drawing.Size(87, 17)
        Me.chkQuickTrailingProfit.TabIndex = 17
        Me.chkQuickTrailingProfit.Text = "Trailing Profit"
        Me.chkQuickTrailingProfit.UseVisualStyleBackColor = True
        '
        'lblQuickPointsFixedProfit
        '
        Me.lblQuickPointsFixedProfit.AutoSize = True
        Me.lblQuickPointsFixedProfit.Location = New System.Drawing.Point(404, 19)
        Me.lblQuickPointsFixedProfit.Margin = New System.Windows.Forms.Padding(3, 0, 8, 0)
        Me.lblQuickPointsFixedProfit.Name = "lblQuickPointsFixedProfit"
        Me.lblQuickPointsFixedProfit.Size = New System.Drawing.Size(15, 13)
        Me.lblQuickPointsFixedProfit.TabIndex = 36
        Me.lblQuickPointsFixedProfit.Text = "%"
        '
        'txtQuickPercentFixedProfit
        '
        Me.txtQuickPercentFixedProfit.Location = New System.Drawing.Point(360, 17)
        Me.txtQuickPercentFixedProfit.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtQuickPercentFixedProfit.MaxLength = 10
        Me.txtQuickPercentFixedProfit.Name = "txtQuickPercentFixedProfit"
        Me.txtQuickPercentFixedProfit.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPercentFixedProfit.TabIndex = 16
        '
        'chkQuickFixedProfit
        '
        Me.chkQuickFixedProfit.AutoSize = True
        Me.chkQuickFixedProfit.Location = New System.Drawing.Point(227, 19)
        Me.chkQuickFixedProfit.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.chkQuickFixedProfit.Name = "chkQuickFixedProfit"
        Me.chkQuickFixedProfit.Size = New System.Drawing.Size(78, 17)
        Me.chkQuickFixedProfit.TabIndex = 15
        Me.chkQuickFixedProfit.Text = "Fixed Profit"
        Me.chkQuickFixedProfit.UseVisualStyleBackColor = True
        '
        'lblQuickPercentTrailingProfit
        '
        Me.lblQuickPercentTrailingProfit.AutoSize = True
        Me.lblQuickPercentTrailingProfit.Location = New System.Drawing.Point(616, 19)
        Me.lblQuickPercentTrailingProfit.Name = "lblQuickPercentTrailingProfit"
        Me.lblQuickPercentTrailingProfit.Size = New System.Drawing.Size(15, 13)
        Me.lblQuickPercentTrailingProfit.TabIndex = 38
        Me.lblQuickPercentTrailingProfit.Text = "%"
        '
        'lblQuickPointsDownTrailing
        '
        Me.lblQuickPointsDownTrailing.AutoSize = True
        Me.lblQuickPointsDownTrailing.Location = New System.Drawing.Point(359, 47)
        Me.lblQuickPointsDownTrailing.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblQuickPointsDownTrailing.Name = "lblQuickPointsDownTrailing"
        Me.lblQuickPointsDownTrailing.Size = New System.Drawing.Size(36, 13)
        Me.lblQuickPointsDownTrailing.TabIndex = 50
        Me.lblQuickPointsDownTrailing.Text = INI_ITEM_POINTS
        '
        'lblQuickPointsUpTrailing
        '
        Me.lblQuickPointsUpTrailing.AutoSize = True
        Me.lblQuickPointsUpTrailing.Location = New System.Drawing.Point(125, 47)
        Me.lblQuickPointsUpTrailing.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblQuickPointsUpTrailing.Name = "lblQuickPointsUpTrailing"
        Me.lblQuickPointsUpTrailing.Size = New System.Drawing.Size(36, 13)
        Me.lblQuickPointsUpTrailing.TabIndex = 49
        Me.lblQuickPointsUpTrailing.Text = INI_ITEM_POINTS
        '
        'lblQuickPointsFixedAbove
        '
        Me.lblQuickPointsFixedAbove.AutoSize = True
        Me.lblQuickPointsFixedAbove.Location = New System.Drawing.Point(359, 20)
        Me.lblQuickPointsFixedAbove.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblQuickPointsFixedAbove.Name = "lblQuickPointsFixedAbove"
        Me.lblQuickPointsFixedAbove.Size = New System.Drawing.Size(36, 13)
        Me.lblQuickPointsFixedAbove.TabIndex = 48
        Me.lblQuickPointsFixedAbove.Text = INI_ITEM_POINTS
        '
        'lblQuickPointsFixedBelow
        '
        Me.lblQuickPointsFixedBelow.AutoSize = True
        Me.lblQuickPointsFixedBelow.Location = New System.Drawing.Point(125, 20)
        Me.lblQuickPointsFixedBelow.Margin = New System.Windows.Forms.Padding(0, 0, 8, 0)
        Me.lblQuickPointsFixedBelow.Name = "lblQuickPointsFixedBelow"
        Me.lblQuickPointsFixedBelow.Size = New System.Drawing.Size(36, 13)
        Me.lblQuickPointsFixedBelow.TabIndex = 47
        Me.lblQuickPointsFixedBelow.Text = INI_ITEM_POINTS
        '
        'txtQuickPointsDownTrailing
        '
        Me.txtQuickPointsDownTrailing.Location = New System.Drawing.Point(316, 43)
        Me.txtQuickPointsDownTrailing.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtQuickPointsDownTrailing.MaxLength = 10
        Me.txtQuickPointsDownTrailing.Name = "txtQuickPointsDownTrailing"
        Me.txtQuickPointsDownTrailing.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPointsDownTrailing.TabIndex = 46
        '
        'txtQuickPointsUpTrailing
        '
        Me.txtQuickPointsUpTrailing.Location = New System.Drawing.Point(84, 43)
        Me.txtQuickPointsUpTrailing.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtQuickPointsUpTrailing.MaxLength = 10
        Me.txtQuickPointsUpTrailing.Name = "txtQuickPointsUpTrailing"
        Me.txtQuickPointsUpTrailing.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPointsUpTrailing.TabIndex = 45
        '
        'txtQuickPointsFixedAbove
        '
        Me.txtQuickPointsFixedAbove.Location = New System.Drawing.Point(315, 16)
        Me.txtQuickPointsFixedAbove.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtQuickPointsFixedAbove.MaxLength = 10
        Me.txtQuickPointsFixedAbove.Name = "txtQuickPointsFixedAbove"
        Me.txtQuickPointsFixedAbove.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPointsFixedAbove.TabIndex = 44
        '
        'txtQuickPointsFixedBelow
        '
        Me.txtQuickPointsFixedBelow.Location = New System.Drawing.Point(84, 16)
        Me.txtQuickPointsFixedBelow.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.txtQuickPointsFixedBelow.MaxLength = 10
        Me.txtQuickPointsFixedBelow.Name = "txtQuickPointsFixedBelow"
        Me.txtQuickPointsFixedBelow.Size = New System.Drawing.Size(41, 20)
        Me.txtQuickPointsFixedBelow.TabIndex = 43
        '
        'chkQuickDownTrailing
        '
        Me.chkQuickDownTrailing.AutoSize = True
        Me.chkQuickDownTrailing.Location = New System.Drawing.Point(227, 45)
        Me.chkQuickDownTrailing.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkQuickDownTrailing.Name = "chkQuickDownTrailing"
        Me.chkQuickDownTrailing.Size = New System.Drawing.Size(91, 17)
        Me.chkQuickDownTrailing.TabIndex = 42
        Me.chkQuickDownTrailing.Text = "Down Trailing"
        Me.chkQuickDownTrailing.UseVisualStyleBackColor = True
        '
        'chkQuickUpTrailing
        '
        Me.chkQuickUpTrailing.AutoSize = True
        Me.chkQuickUpTrailing.Location = New System.Drawing.Point(4, 45)
        Me.chkQuickUpTrailing.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkQuickUpTrailing.Name = "chkQuickUpTrailing"
        Me.chkQuickUpTrailing.Size = New System.Drawing.Size(77, 17)
        Me.chkQuickUpTrailing.TabIndex = 41
        Me.chkQuickUpTrailing.Text = "Up Trailing"
        Me.chkQuickUpTrailing.UseVisualStyleBackColor = True
        '
        'chkQuickFixedAbovePrice
        '
        Me.chkQuickFixedAbovePrice.AutoSize = True
        Me.chkQuickFixedAbovePrice.Location = New System.Drawing.Point(227, 18)
        Me.chkQuickFixedAbovePrice.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkQuickFixedAbovePrice.Name = "chkQuickFixedAbovePrice"
        Me.chkQuickFixedAbovePrice.Size = New System.Drawing.Size(84, 17)
        Me.chkQuickFixedAbovePrice.TabIndex = 40
        Me.chkQuickFixedAbovePrice.Text = "Above Price"
        Me.chkQuickFixedAbovePrice.UseVisualStyleBackColor = True
        '
        'chkQuickFixedBelowPrice
        '
        Me.chkQuickFixedBelowPrice.AutoSize = True
        Me.chkQuickFixedBelowPrice.Location = New System.Drawing.Point(4, 18)
        Me.chkQuickFixedBelowPrice.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.chkQuickFixedBelowPrice.Name = "chkQuickFixedBelowPrice"
        Me.chkQuickFixedBelowPrice.Size = New System.Drawing.Size(82, 17)
        Me.chkQuickFixedBelowPrice.TabIndex = 39
        Me.chkQuickFixedBelowPrice.Text = "Below Price"
        Me.chkQuickFixedBelowPrice.UseVisualStyleBackColor = True
        '
        'lblSymbol
        '
        Me.lblSymbol.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSymbol.Location = New System.Drawing.Point(0, 4)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(281, 16)
        Me.lblSymbol.TabIndex = 35
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(500, 1)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdSubmit
        '
        Me.cmdSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSubmit.Location = New System.Drawing.Point(570, 1)
        Me.cmdSubmit.Name = "cmdSubmit"
        Me.cmdSubmit.Size = New System.Drawing.Size(64, 24)
        Me.cmdSubmit.TabIndex = 2
        Me.cmdSubmit.Text = "Submit"
        '
        'cmdExpandCollapse
        '
        Me.cmdExpandCollapse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExpandCollapse.BackgroundImage = Global.VTTradePlanEngine100.My.Resources.Resources.Expand
        Me.cmdExpandCollapse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdExpandCollapse.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.cmdExpandCollapse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExpandCollapse.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExpandCollapse.Location = New System.Drawing.Point(0, 376)
        Me.cmdExpandCollapse.Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.cmdExpandCollapse.Name = "cmdExpandCollapse"
        Me.cmdExpandCollapse.Size = New System.Drawing.Size(634, 15)
        Me.cmdExpandCollapse.TabIndex = 19
        Me.cmdExpandCollapse.UseVisualStyleBackColor = True
        '
        'fraQuickStopsUnderlyer
        '
        Me.fraQuickStopsUnderlyer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.txtQuickPointsFixedBelow)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.lblQuickPointsDownTrailing)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.lblQuickPointsFixedAbove)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.lblQuickPointsFixedBelow)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.lblQuickPointsUpTrailing)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.chkQuickFixedBelowPrice)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.chkQuickFixedAbovePrice)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.txtQuickPointsFixedAbove)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.txtQuickPointsUpTrailing)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.txtQuickPointsDownTrailing)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.chkQuickUpTrailing)
        Me.fraQuickStopsUnderlyer.Controls.Add(Me.chkQuickDownTrailing)
        Me.fraQuickStopsUnderlyer.Location = New System.Drawing.Point(0, 305)
        Me.fraQuickStopsUnderlyer.Name = "fraQuickStopsUnderlyer"
        Me.fraQuickStopsUnderlyer.Size = New System.Drawing.Size(635, 69)
        Me.fraQuickStopsUnderlyer.TabIndex = 51
        Me.fraQuickStopsUnderlyer.TabStop = False
        Me.fraQuickStopsUnderlyer.Text = "Quick Stops (Underlyer)"
        '
        'ctlTradeOrders
        '
        Me.ctlTradeOrders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlTradeOrders.Location = New System.Drawing.Point(0, 116)
        Me.ctlTradeOrders.Margin = New System.Windows.Forms.Padding(0)
        Me.ctlTradeOrders.Name = "ctlTradeOrders"
        Me.ctlTradeOrders.Size = New System.Drawing.Size(635, 41)
        Me.ctlTradeOrders.TabIndex = 10
        '
        'ctlOrderQuick
        '
        Me.ctlOrderQuick.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlOrderQuick.DP = Nothing
        Me.ctlOrderQuick.Location = New System.Drawing.Point(0, 160)
        Me.ctlOrderQuick.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ctlOrderQuick.Name = "ctlOrderQuick"
        Me.ctlOrderQuick.Size = New System.Drawing.Size(635, 101)
        Me.ctlOrderQuick.TabIndex = 11
        '
        'ctlCurrentConditions
        '
        Me.ctlCurrentConditions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlCurrentConditions.InactiveMode = False
        Me.ctlCurrentConditions.Location = New System.Drawing.Point(0, 391)
        Me.ctlCurrentConditions.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ctlCurrentConditions.Name = "ctlCurrentConditions"
        Me.ctlCurrentConditions.Size = New System.Drawing.Size(635, 58)
        Me.ctlCurrentConditions.Step = 0
        Me.ctlCurrentConditions.TabIndex = 20
        '
        'ctlNextConditions
        '
        Me.ctlNextConditions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlNextConditions.InactiveMode = False
        Me.ctlNextConditions.Location = New System.Drawing.Point(0, 449)
        Me.ctlNextConditions.Margin = New System.Windows.Forms.Padding(0)
        Me.ctlNextConditions.Name = "ctlNextConditions"
        Me.ctlNextConditions.Size = New System.Drawing.Size(635, 62)
        Me.ctlNextConditions.Step = 0
        Me.ctlNextConditions.TabIndex = 21
        '
        'ctlTradePositions
        '
        Me.ctlTradePositions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ctlTradePositions.AutoSize = True
        Me.ctlTradePositions.Location = New System.Drawing.Point(0, 26)
        Me.ctlTradePositions.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.ctlTradePositions.Name = "ctlTradePositions"
        Me.ctlTradePositions.Size = New System.Drawing.Size(635, 40)
        Me.ctlTradePositions.TabIndex = 3
        '
        'ctlTrade
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.fraQuickStopsUnderlyer)
        Me.Controls.Add(Me.cmdExpandCollapse)
        Me.Controls.Add(Me.ctlTradeOrders)
        Me.Controls.Add(Me.ctlOrderQuick)
        Me.Controls.Add(Me.cmbAccounts)
        Me.Controls.Add(Me.cmdSubmit)
        Me.Controls.Add(Me.lblAccount)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.lblSymbol)
        Me.Controls.Add(Me.fraQuickStops)
        Me.Controls.Add(Me.ctlCurrentConditions)
        Me.Controls.Add(Me.ctlNextConditions)
        Me.Controls.Add(Me.ctlTradePositions)
        Me.Controls.Add(Me.fraCondition)
        Me.Name = "ctlTrade"
        Me.Size = New System.Drawing.Size(635, 515)
        Me.fraCondition.ResumeLayout(False)
        Me.fraCondition.PerformLayout()
        Me.fraQuickStops.ResumeLayout(False)
        Me.fraQuickStops.PerformLayout()
        Me.fraQuickStopsUnderlyer.ResumeLayout(False)
        Me.fraQuickStopsUnderlyer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
