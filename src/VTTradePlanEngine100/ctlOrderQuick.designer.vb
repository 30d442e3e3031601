<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlOrderQuick
    Inherits DravoNo.ctlBase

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
        Me.fraOrder = New System.Windows.Forms.GroupBox()
        Me.chkOrderAllorNone = New System.Windows.Forms.CheckBox()
        Me.cmdTradeCalculator = New System.Windows.Forms.Button()
        Me.txtOrderSymbol = New System.Windows.Forms.TextBox()
        Me.cmbOrderRoutes = New System.Windows.Forms.ComboBox()
        Me.optOrderSell = New System.Windows.Forms.RadioButton()
        Me.lblOrderSymbol = New System.Windows.Forms.Label()
        Me.cmdOptionChain = New System.Windows.Forms.Button()
        Me.optOrderBuy = New System.Windows.Forms.RadioButton()
        Me.cmbOrderTypes = New System.Windows.Forms.ComboBox()
        Me.lblOrderType = New System.Windows.Forms.Label()
        Me.txtOrderLimitPrice = New System.Windows.Forms.TextBox()
        Me.lblOrderLimitPrice = New System.Windows.Forms.Label()
        Me.txtOrderStopPrice = New System.Windows.Forms.TextBox()
        Me.cmbOrderTIFs = New System.Windows.Forms.ComboBox()
        Me.lblOrderTIF = New System.Windows.Forms.Label()
        Me.txtOrderQuantity = New System.Windows.Forms.TextBox()
        Me.lblOrderRoute = New System.Windows.Forms.Label()
        Me.lblOrderStop = New System.Windows.Forms.Label()
        Me.lblOrderQuantity = New System.Windows.Forms.Label()
        Me.ttMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraOrder
        '
        Me.fraOrder.Controls.Add(Me.chkOrderAllorNone)
        Me.fraOrder.Controls.Add(Me.cmdTradeCalculator)
        Me.fraOrder.Controls.Add(Me.txtOrderSymbol)
        Me.fraOrder.Controls.Add(Me.cmbOrderRoutes)
        Me.fraOrder.Controls.Add(Me.optOrderSell)
        Me.fraOrder.Controls.Add(Me.lblOrderSymbol)
        Me.fraOrder.Controls.Add(Me.cmdOptionChain)
        Me.fraOrder.Controls.Add(Me.optOrderBuy)
        Me.fraOrder.Controls.Add(Me.cmbOrderTypes)
        Me.fraOrder.Controls.Add(Me.lblOrderType)
        Me.fraOrder.Controls.Add(Me.txtOrderLimitPrice)
        Me.fraOrder.Controls.Add(Me.lblOrderLimitPrice)
        Me.fraOrder.Controls.Add(Me.txtOrderStopPrice)
        Me.fraOrder.Controls.Add(Me.cmbOrderTIFs)
        Me.fraOrder.Controls.Add(Me.lblOrderTIF)
        Me.fraOrder.Controls.Add(Me.txtOrderQuantity)
        Me.fraOrder.Controls.Add(Me.lblOrderRoute)
        Me.fraOrder.Controls.Add(Me.lblOrderStop)
        Me.fraOrder.Controls.Add(Me.lblOrderQuantity)
        Me.fraOrder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fraOrder.Location = New System.Drawing.Point(0, 0)
        Me.fraOrder.Margin = New System.Windows.Forms.Padding(0)
        Me.fraOrder.Name = "fraOrder"
        Me.fraOrder.Size = New System.Drawing.Size(618, 101)
        Me.fraOrder.TabIndex = 9
        Me.fraOrder.TabStop = False
        Me.fraOrder.Text = "Order"
        '
        'chkOrderAllorNone
        '
        Me.chkOrderAllorNone.AutoSize = True
        Me.chkOrderAllorNone.Location = New System.Drawing.Point(322, 78)
        Me.chkOrderAllorNone.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.chkOrderAllorNone.Name = "chkOrderAllorNone"
        Me.chkOrderAllorNone.Size = New System.Drawing.Size(78, 17)
        Me.chkOrderAllorNone.TabIndex = 11
        Me.chkOrderAllorNone.Text = "All or None"
        Me.chkOrderAllorNone.UseVisualStyleBackColor = True
        '
        'cmdTradeCalculator
        '
        Me.cmdTradeCalculator.Location = New System.Drawing.Point(277, 17)
        Me.cmdTradeCalculator.Name = "cmdTradeCalculator"
        Me.cmdTradeCalculator.Size = New System.Drawing.Size(97, 22)
        Me.cmdTradeCalculator.TabIndex = 3
        Me.cmdTradeCalculator.Text = "Trade Calculator"
        '
        'txtOrderSymbol
        '
        Me.txtOrderSymbol.Location = New System.Drawing.Point(434, 18)
        Me.txtOrderSymbol.MaxLength = 14
        Me.txtOrderSymbol.Name = "txtOrderSymbol"
        Me.txtOrderSymbol.Size = New System.Drawing.Size(92, 20)
        Me.txtOrderSymbol.TabIndex = 4
        Me.txtOrderSymbol.TabStop = False
        '
        'cmbOrderRoutes
        '
        Me.cmbOrderRoutes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderRoutes.Location = New System.Drawing.Point(268, 49)
        Me.cmbOrderRoutes.Margin = New System.Windows.Forms.Padding(3, 3, 3, 5)
        Me.cmbOrderRoutes.Name = "cmbOrderRoutes"
        Me.cmbOrderRoutes.Size = New System.Drawing.Size(106, 21)
        Me.cmbOrderRoutes.TabIndex = 7
        '
        'optOrderSell
        '
        Me.optOrderSell.Appearance = System.Windows.Forms.Appearance.Button
        Me.optOrderSell.Location = New System.Drawing.Point(76, 16)
        Me.optOrderSell.Name = "optOrderSell"
        Me.optOrderSell.Size = New System.Drawing.Size(64, 24)
        Me.optOrderSell.TabIndex = 1
        Me.optOrderSell.TabStop = True
        Me.optOrderSell.Text = "Sell"
        Me.optOrderSell.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optOrderSell.UseVisualStyleBackColor = False
        '
        'lblOrderSymbol
        '
        Me.lblOrderSymbol.Location = New System.Drawing.Point(381, 21)
        Me.lblOrderSymbol.Name = "lblOrderSymbol"
        Me.lblOrderSymbol.Size = New System.Drawing.Size(51, 16)
        Me.lblOrderSymbol.TabIndex = 17
        Me.lblOrderSymbol.Text = "Symbol:"
        '
        'cmdOptionChain
        '
        Me.cmdOptionChain.Location = New System.Drawing.Point(529, 16)
        Me.cmdOptionChain.Name = "cmdOptionChain"
        Me.cmdOptionChain.Size = New System.Drawing.Size(83, 22)
        Me.cmdOptionChain.TabIndex = 5
        Me.cmdOptionChain.Text = "Option Chain"
        '
        'optOrderBuy
        '
        Me.optOrderBuy.Appearance = System.Windows.Forms.Appearance.Button
        Me.optOrderBuy.Location = New System.Drawing.Point(6, 16)
        Me.optOrderBuy.Name = "optOrderBuy"
        Me.optOrderBuy.Size = New System.Drawing.Size(64, 24)
        Me.optOrderBuy.TabIndex = 0
        Me.optOrderBuy.TabStop = True
        Me.optOrderBuy.Text = "Buy"
        Me.optOrderBuy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.optOrderBuy.UseVisualStyleBackColor = False
        '
        'cmbOrderTypes
        '
        Me.cmbOrderTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderTypes.Location = New System.Drawing.Point(80, 47)
        Me.cmbOrderTypes.Name = "cmbOrderTypes"
        Me.cmbOrderTypes.Size = New System.Drawing.Size(104, 21)
        Me.cmbOrderTypes.TabIndex = 6
        '
        'lblOrderType
        '
        Me.lblOrderType.Location = New System.Drawing.Point(4, 50)
        Me.lblOrderType.Name = "lblOrderType"
        Me.lblOrderType.Size = New System.Drawing.Size(73, 16)
        Me.lblOrderType.TabIndex = 6
        Me.lblOrderType.Text = "Order Type:"
        '
        'txtOrderLimitPrice
        '
        Me.txtOrderLimitPrice.Location = New System.Drawing.Point(233, 76)
        Me.txtOrderLimitPrice.MaxLength = 10
        Me.txtOrderLimitPrice.Name = "txtOrderLimitPrice"
        Me.txtOrderLimitPrice.Size = New System.Drawing.Size(77, 20)
        Me.txtOrderLimitPrice.TabIndex = 10
        '
        'lblOrderLimitPrice
        '
        Me.lblOrderLimitPrice.Location = New System.Drawing.Point(164, 78)
        Me.lblOrderLimitPrice.Name = "lblOrderLimitPrice"
        Me.lblOrderLimitPrice.Size = New System.Drawing.Size(69, 16)
        Me.lblOrderLimitPrice.TabIndex = 10
        Me.lblOrderLimitPrice.Text = "Limit Price:"
        '
        'txtOrderStopPrice
        '
        Me.txtOrderStopPrice.Location = New System.Drawing.Point(81, 76)
        Me.txtOrderStopPrice.MaxLength = 10
        Me.txtOrderStopPrice.Name = "txtOrderStopPrice"
        Me.txtOrderStopPrice.Size = New System.Drawing.Size(77, 20)
        Me.txtOrderStopPrice.TabIndex = 9
        '
        'cmbOrderTIFs
        '
        Me.cmbOrderTIFs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrderTIFs.Location = New System.Drawing.Point(462, 47)
        Me.cmbOrderTIFs.Name = "cmbOrderTIFs"
        Me.cmbOrderTIFs.Size = New System.Drawing.Size(64, 21)
        Me.cmbOrderTIFs.TabIndex = 8
        '
        'lblOrderTIF
        '
        Me.lblOrderTIF.Location = New System.Drawing.Point(381, 52)
        Me.lblOrderTIF.Name = "lblOrderTIF"
        Me.lblOrderTIF.Size = New System.Drawing.Size(80, 16)
        Me.lblOrderTIF.TabIndex = 12
        Me.lblOrderTIF.Text = "Time in Force:"
        '
        'txtOrderQuantity
        '
        Me.txtOrderQuantity.Location = New System.Drawing.Point(205, 18)
        Me.txtOrderQuantity.MaxLength = 10
        Me.txtOrderQuantity.Name = "txtOrderQuantity"
        Me.txtOrderQuantity.Size = New System.Drawing.Size(69, 20)
        Me.txtOrderQuantity.TabIndex = 2
        '
        'lblOrderRoute
        '
        Me.lblOrderRoute.Location = New System.Drawing.Point(192, 52)
        Me.lblOrderRoute.Name = "lblOrderRoute"
        Me.lblOrderRoute.Size = New System.Drawing.Size(74, 16)
        Me.lblOrderRoute.TabIndex = 19
        Me.lblOrderRoute.Text = "Order Route:"
        '
        'lblOrderStop
        '
        Me.lblOrderStop.Location = New System.Drawing.Point(4, 78)
        Me.lblOrderStop.Name = "lblOrderStop"
        Me.lblOrderStop.Size = New System.Drawing.Size(74, 16)
        Me.lblOrderStop.TabIndex = 8
        Me.lblOrderStop.Text = "Stop Price:"
        '
        'lblOrderQuantity
        '
        Me.lblOrderQuantity.Location = New System.Drawing.Point(149, 21)
        Me.lblOrderQuantity.Name = "lblOrderQuantity"
        Me.lblOrderQuantity.Size = New System.Drawing.Size(53, 16)
        Me.lblOrderQuantity.TabIndex = 14
        Me.lblOrderQuantity.Text = "Quantity:"
        '
        'ctlOrderQuick
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.fraOrder)
        Me.Name = "ctlOrderQuick"
        Me.Size = New System.Drawing.Size(618, 101)
        Me.fraOrder.ResumeLayout(False)
        Me.fraOrder.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraOrder As System.Windows.Forms.GroupBox
    Friend WithEvents chkOrderAllorNone As System.Windows.Forms.CheckBox
    Friend WithEvents cmdTradeCalculator As System.Windows.Forms.Button
    Friend WithEvents txtOrderSymbol As System.Windows.Forms.TextBox
    Friend WithEvents cmbOrderRoutes As System.Windows.Forms.ComboBox
    Friend WithEvents optOrderSell As System.Windows.Forms.RadioButton
    Friend WithEvents lblOrderSymbol As System.Windows.Forms.Label
    Friend WithEvents cmdOptionChain As System.Windows.Forms.Button
    Friend WithEvents optOrderBuy As System.Windows.Forms.RadioButton
    Friend WithEvents cmbOrderTypes As System.Windows.Forms.ComboBox
    Friend WithEvents lblOrderType As System.Windows.Forms.Label
    Friend WithEvents txtOrderLimitPrice As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderLimitPrice As System.Windows.Forms.Label
    Friend WithEvents txtOrderStopPrice As System.Windows.Forms.TextBox
    Friend WithEvents cmbOrderTIFs As System.Windows.Forms.ComboBox
    Friend WithEvents lblOrderTIF As System.Windows.Forms.Label
    Friend WithEvents txtOrderQuantity As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderRoute As System.Windows.Forms.Label
    Friend WithEvents lblOrderStop As System.Windows.Forms.Label
    Friend WithEvents lblOrderQuantity As System.Windows.Forms.Label
    Friend WithEvents ttMain As System.Windows.Forms.ToolTip
End Class
