Partial Class ctlTradePlanEditor
    Inherits DravoNo.ctlBase

    Friend WithEvents lblLinkVirtualsInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents fraThresholdStop As System.Windows.Forms.GroupBox
    Friend WithEvents optUseThreshold As System.Windows.Forms.RadioButton
    Friend WithEvents optIgnoreThreshold As System.Windows.Forms.RadioButton
    Friend WithEvents optEntryClose As System.Windows.Forms.RadioButton
    Friend WithEvents optEntryHighLow As System.Windows.Forms.RadioButton
    Friend WithEvents fraAdjustEntryStop As System.Windows.Forms.GroupBox
    Friend WithEvents optEntryOpen As System.Windows.Forms.RadioButton
    Friend WithEvents optEntryEntry As System.Windows.Forms.RadioButton
    Friend WithEvents lblPriorBar As System.Windows.Forms.Label
    Friend WithEvents lblCurrentBar As System.Windows.Forms.Label
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents SplitterMiddle As System.Windows.Forms.Splitter
    Friend WithEvents tabCondition As System.Windows.Forms.TabControl
    Friend WithEvents tpVirtual As System.Windows.Forms.TabPage
    Friend WithEvents lblVirtualUnits As System.Windows.Forms.Label
    Friend WithEvents cmdOrderAdd As System.Windows.Forms.Button
    Friend WithEvents chkCloseAll As System.Windows.Forms.CheckBox
    Friend WithEvents tpOrders As System.Windows.Forms.TabPage
    Friend WithEvents flpOrders As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents fraOrders As System.Windows.Forms.GroupBox
    Friend WithEvents lblNoOrders As System.Windows.Forms.Label
    Friend WithEvents chkVirtualBrokerStop As System.Windows.Forms.CheckBox
    Friend WithEvents fraTestStop As System.Windows.Forms.GroupBox
    Friend WithEvents optTestBar As System.Windows.Forms.RadioButton
    Friend WithEvents optTestTick As System.Windows.Forms.RadioButton
    Friend WithEvents mnuStopParams As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuStopParamsExpandedView As System.Windows.Forms.MenuItem
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents chkEnableSearch As System.Windows.Forms.CheckBox
    Friend WithEvents fraOptionSearch As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSettings As System.Windows.Forms.Button

End Class
