Imports System.ComponentModel
Imports DravoNo.modLocalize

Partial Class frmEditAlert
    Inherits DravoNo.frmBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents fraSignalTypes As System.Windows.Forms.GroupBox
    Friend WithEvents chkSignalPending As System.Windows.Forms.CheckBox
    Friend WithEvents chkSignalExit As System.Windows.Forms.CheckBox
    Friend WithEvents chkSignalEntry As System.Windows.Forms.CheckBox
    Protected Friend WithEvents ImageListLong As System.Windows.Forms.ImageList
    Friend WithEvents chkSignalPendingExit As System.Windows.Forms.CheckBox
    Friend WithEvents chkSignalReinforced As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlwaysActive As System.Windows.Forms.CheckBox
    Friend WithEvents optBoth As System.Windows.Forms.RadioButton
    Friend WithEvents optLong As System.Windows.Forms.RadioButton
    Friend WithEvents optShort As System.Windows.Forms.RadioButton
    Friend WithEvents fraSignalDirection As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents fraAlertType As System.Windows.Forms.GroupBox
    Friend WithEvents optIndicator As System.Windows.Forms.RadioButton
    Friend WithEvents optPattern As System.Windows.Forms.RadioButton
    Friend WithEvents optSignal As System.Windows.Forms.RadioButton
    Friend WithEvents fraPatternAlert As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClearAllPatterns As System.Windows.Forms.Button
    Friend WithEvents cmdSelectAllPatterns As System.Windows.Forms.Button
    Friend WithEvents fraIndicatorAlert As System.Windows.Forms.GroupBox
    Friend WithEvents cmdShortFormula As System.Windows.Forms.Button
    Friend WithEvents cmdLongFormula As System.Windows.Forms.Button
    Friend WithEvents txtLongIndicator As System.Windows.Forms.TextBox
    Friend WithEvents txtShortIndicator As System.Windows.Forms.TextBox
    Friend WithEvents chkAutoClose As System.Windows.Forms.CheckBox
    Friend WithEvents txtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
    Protected Friend WithEvents ImageListShort As System.Windows.Forms.ImageList
    Friend WithEvents lblPendingShort As System.Windows.Forms.Label
    Friend WithEvents lblPendingLong As System.Windows.Forms.Label
    Friend WithEvents lblReinforcedShort As System.Windows.Forms.Label
    Friend WithEvents lblReinforcedLong As System.Windows.Forms.Label
    Friend WithEvents lblShort As System.Windows.Forms.Label
    Friend WithEvents lblLong As System.Windows.Forms.Label
    Friend WithEvents chkShowChart As System.Windows.Forms.CheckBox
    Friend WithEvents lblShortCondition As System.Windows.Forms.Label
    Friend WithEvents lblLongCondition As System.Windows.Forms.Label
    Friend WithEvents txtRepeatTimes As System.Windows.Forms.TextBox
    Friend WithEvents lblTimes As System.Windows.Forms.Label
    Friend WithEvents chkRepeat As System.Windows.Forms.CheckBox
    Friend WithEvents lstStrategies As System.Windows.Forms.ComboBox
    Friend WithEvents tdbPatterns As C1.Win.C1TrueDBGrid.C1TrueDBGrid

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditAlert))
        Me.fdFileBrowser = New System.Windows.Forms.OpenFileDialog
        Me.txtSymbol = New System.Windows.Forms.TextBox
        Me.lstRTField = New System.Windows.Forms.ComboBox
        Me.lstDirection = New System.Windows.Forms.ComboBox
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.lblSymbol = New System.Windows.Forms.Label
        Me.lblItem = New System.Windows.Forms.Label
        Me.lblDirection = New System.Windows.Forms.Label
        Me.lblValue = New System.Windows.Forms.Label
        Me.fraActions = New System.Windows.Forms.GroupBox
        Me.txtRepeatTimes = New System.Windows.Forms.TextBox
        Me.lblTimes = New System.Windows.Forms.Label
        Me.chkRepeat = New System.Windows.Forms.CheckBox
        Me.chkShowChart = New System.Windows.Forms.CheckBox
        Me.txtTimeout = New System.Windows.Forms.TextBox
        Me.lblSeconds = New System.Windows.Forms.Label
        Me.chkAutoClose = New System.Windows.Forms.CheckBox
        Me.cmdBrowseWAV = New System.Windows.Forms.Button
        Me.cmdTestWAV = New System.Windows.Forms.Button
        Me.lstWAVFile = New System.Windows.Forms.ComboBox
        Me.chkAlertList = New System.Windows.Forms.CheckBox
        Me.chkMsgBox = New System.Windows.Forms.CheckBox
        Me.chkPlaySound = New System.Windows.Forms.CheckBox
        Me.cmdSetDefaults = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSave = New System.Windows.Forms.Button
        Me.lblctlCmbPC = New System.Windows.Forms.Label
        Me.optDay = New System.Windows.Forms.RadioButton
        Me.optGTC = New System.Windows.Forms.RadioButton
        Me.fraSignalTypes = New System.Windows.Forms.GroupBox
        Me.lstStrategies = New System.Windows.Forms.ComboBox
        Me.lblReinforcedShort = New System.Windows.Forms.Label
        Me.ImageListShort = New System.Windows.Forms.ImageList(Me.components)
        Me.lblReinforcedLong = New System.Windows.Forms.Label
        Me.ImageListLong = New System.Windows.Forms.ImageList(Me.components)
        Me.lblShort = New System.Windows.Forms.Label
        Me.lblLong = New System.Windows.Forms.Label
        Me.lblPendingShort = New System.Windows.Forms.Label
        Me.lblPendingLong = New System.Windows.Forms.Label
        Me.chkSignalReinforced = New System.Windows.Forms.CheckBox
        Me.chkSignalPendingExit = New System.Windows.Forms.CheckBox
        Me.chkSignalExit = New System.Windows.Forms.CheckBox
        Me.chkSignalEntry = New System.Windows.Forms.CheckBox
        Me.chkSignalPending = New System.Windows.Forms.CheckBox
        Me.fraPatternAlert = New System.Windows.Forms.GroupBox
        Me.tdbPatterns = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
        Me.cmdClearAllPatterns = New System.Windows.Forms.Button
        Me.cmdSelectAllPatterns = New System.Windows.Forms.Button
        Me.chkAlwaysActive = New System.Windows.Forms.CheckBox
        Me.optBoth = New System.Windows.Forms.RadioButton
        Me.optLong = New System.Windows.Forms.RadioButton
        Me.optShort = New System.Windows.Forms.RadioButton
        Me.fraSignalDirection = New System.Windows.Forms.GroupBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fraAlertType = New System.Windows.Forms.GroupBox
        Me.optIndicator = New System.Windows.Forms.RadioButton
        Me.optPattern = New System.Windows.Forms.RadioButton
        Me.optSignal = New System.Windows.Forms.RadioButton
        Me.fraIndicatorAlert = New System.Windows.Forms.GroupBox
        Me.lblShortCondition = New System.Windows.Forms.Label
        Me.lblLongCondition = New System.Windows.Forms.Label
        Me.txtShortIndicator = New System.Windows.Forms.TextBox
        Me.txtLongIndicator = New System.Windows.Forms.TextBox
        Me.cmdShortFormula = New System.Windows.Forms.Button
        Me.cmdLongFormula = New System.Windows.Forms.Button
        Me.fraActions.SuspendLayout()
        Me.fraSignalTypes.SuspendLayout()
        Me.fraPatternAlert.SuspendLayout()
        CType(Me.tdbPatterns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSignalDirection.SuspendLayout()
        Me.fraAlertType.SuspendLayout()
        Me.fraIndicatorAlert.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSymbol
        '
        Me.txtSymbol.Location = New System.Drawing.Point(4, 4)
        Me.txtSymbol.Name = "txtSymbol"
        Me.txtSymbol.Size = New System.Drawing.Size(64, 20)
        Me.txtSymbol.TabIndex = 1
        '
        'lstRTField
        '
        Me.lstRTField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstRTField.Location = New System.Drawing.Point(76, 4)
        Me.lstRTField.Name = "lstRTField"
        Me.lstRTField.Size = New System.Drawing.Size(100, 21)
        Me.lstRTField.TabIndex = 2
        '
        'lstDirection
        '
        Me.lstDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDirection.Location = New System.Drawing.Point(184, 4)
        Me.lstDirection.Name = "lstDirection"
        Me.lstDirection.Size = New System.Drawing.Size(100, 21)
        Me.lstDirection.TabIndex = 3
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(290, 4)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.Size = New System.Drawing.Size(64, 20)
        Me.txtValue.TabIndex = 4
        '
        'lblSymbol
        '
        Me.lblSymbol.AutoSize = True
        Me.lblSymbol.Location = New System.Drawing.Point(4, 28)
        Me.lblSymbol.Name = "lblSymbol"
        Me.lblSymbol.Size = New System.Drawing.Size(41, 13)
        Me.lblSymbol.TabIndex = 5
        Me.lblSymbol.Text = "Symbol"
        '
        'lblItem
        '
        Me.lblItem.Location = New System.Drawing.Point(76, 28)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.Size = New System.Drawing.Size(100, 16)
        Me.lblItem.TabIndex = 6
        Me.lblItem.Text = "Item"
        '
        'lblDirection
        '
        Me.lblDirection.Location = New System.Drawing.Point(184, 28)
        Me.lblDirection.Name = "lblDirection"
        Me.lblDirection.Size = New System.Drawing.Size(96, 16)
        Me.lblDirection.TabIndex = 7
        Me.lblDirection.Text = "Direction"
        '
        'lblValue
        '
        Me.lblValue.Location = New System.Drawing.Point(290, 28)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(64, 16)
        Me.lblValue.TabIndex = 8
        Me.lblValue.Text = "Value"
        '
        'fraActions
        '
        Me.fraActions.Controls.Add(Me.txtRepeatTimes)
        Me.fraActions.Controls.Add(Me.lblTimes)
        Me.fraActions.Controls.Add(Me.chkRepeat)
        Me.fraActions.Controls.Add(Me.chkShowChart)
        Me.fraActions.Controls.Add(Me.txtTimeout)
        Me.fraActions.Controls.Add(Me.lblSeconds)
        Me.fraActions.Controls.Add(Me.chkAutoClose)
        Me.fraActions.Controls.Add(Me.cmdBrowseWAV)
        Me.fraActions.Controls.Add(Me.cmdTestWAV)
        Me.fraActions.Controls.Add(Me.lstWAVFile)
        Me.fraActions.Controls.Add(Me.chkAlertList)
        Me.fraActions.Controls.Add(Me.chkMsgBox)
        Me.fraActions.Controls.Add(Me.chkPlaySound)
        Me.fraActions.Location = New System.Drawing.Point(4, 246)
        Me.fraActions.Name = "fraActions"
        Me.fraActions.Size = New System.Drawing.Size(351, 157)
        Me.fraActions.TabIndex = 9
        Me.fraActions.TabStop = False
        Me.fraActions.Text = "Actions"
        '
        'txtRepeatTimes
        '
        Me.txtRepeatTimes.Location = New System.Drawing.Point(103, 43)
        Me.txtRepeatTimes.Name = "txtRepeatTimes"
        Me.txtRepeatTimes.Size = New System.Drawing.Size(43, 20)
        Me.txtRepeatTimes.TabIndex = 16
        Me.txtRepeatTimes.Text = "3"
        Me.txtRepeatTimes.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblTimes
        '
        Me.lblTimes.Location = New System.Drawing.Point(152, 45)
        Me.lblTimes.Name = "lblTimes"
        Me.lblTimes.Size = New System.Drawing.Size(64, 16)
        Me.lblTimes.TabIndex = 17
        Me.lblTimes.Text = "times"
        '
        'chkRepeat
        '
        Me.chkRepeat.Location = New System.Drawing.Point(22, 45)
        Me.chkRepeat.Name = "chkRepeat"
        Me.chkRepeat.Size = New System.Drawing.Size(57, 18)
        Me.chkRepeat.TabIndex = 15
        Me.chkRepeat.Text = "Play"
        '
        'chkShowChart
        '
        Me.chkShowChart.Location = New System.Drawing.Point(4, 115)
        Me.chkShowChart.Name = "chkShowChart"
        Me.chkShowChart.Size = New System.Drawing.Size(188, 16)
        Me.chkShowChart.TabIndex = 14
        Me.chkShowChart.Text = "Show Chart"
        '
        'txtTimeout
        '
        Me.txtTimeout.Location = New System.Drawing.Point(172, 91)
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(43, 20)
        Me.txtTimeout.TabIndex = 12
        Me.txtTimeout.Text = "5"
        Me.txtTimeout.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblSeconds
        '
        Me.lblSeconds.Location = New System.Drawing.Point(222, 94)
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(64, 16)
        Me.lblSeconds.TabIndex = 13
        Me.lblSeconds.Text = "seconds"
        '
        'chkAutoClose
        '
        Me.chkAutoClose.Location = New System.Drawing.Point(22, 92)
        Me.chkAutoClose.Name = "chkAutoClose"
        Me.chkAutoClose.Size = New System.Drawing.Size(148, 18)
        Me.chkAutoClose.TabIndex = 11
        Me.chkAutoClose.Text = "Close Automatically after"
        '
        'cmdBrowseWAV
        '
        Me.cmdBrowseWAV.Location = New System.Drawing.Point(326, 16)
        Me.cmdBrowseWAV.Name = "cmdBrowseWAV"
        Me.cmdBrowseWAV.Size = New System.Drawing.Size(20, 20)
        Me.cmdBrowseWAV.TabIndex = 10
        Me.cmdBrowseWAV.Text = "..."
        '
        'cmdTestWAV
        '
        Me.cmdTestWAV.Image = New System.Drawing.Bitmap(16, 16)
        Me.cmdTestWAV.Location = New System.Drawing.Point(300, 16)
        Me.cmdTestWAV.Name = "cmdTestWAV"
        Me.cmdTestWAV.Size = New System.Drawing.Size(20, 20)
        Me.cmdTestWAV.TabIndex = 9
        '
        'lstWAVFile
        '
        Me.lstWAVFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstWAVFile.Location = New System.Drawing.Point(104, 16)
        Me.lstWAVFile.Name = "lstWAVFile"
        Me.lstWAVFile.Size = New System.Drawing.Size(190, 21)
        Me.lstWAVFile.TabIndex = 8
        '
        'chkAlertList
        '
        Me.chkAlertList.Location = New System.Drawing.Point(4, 136)
        Me.chkAlertList.Name = "chkAlertList"
        Me.chkAlertList.Size = New System.Drawing.Size(188, 16)
        Me.chkAlertList.TabIndex = 7
        Me.chkAlertList.Text = "Show Alert List"
        '
        'chkMsgBox
        '
        Me.chkMsgBox.Location = New System.Drawing.Point(4, 67)
        Me.chkMsgBox.Name = "chkMsgBox"
        Me.chkMsgBox.Size = New System.Drawing.Size(188, 23)
        Me.chkMsgBox.TabIndex = 6
        Me.chkMsgBox.Text = "Show Message Box with Symbol"
        '
        'chkPlaySound
        '
        Me.chkPlaySound.Location = New System.Drawing.Point(4, 15)
        Me.chkPlaySound.Name = "chkPlaySound"
        Me.chkPlaySound.Size = New System.Drawing.Size(92, 22)
        Me.chkPlaySound.TabIndex = 5
        Me.chkPlaySound.Text = "Play Sound"
        '
        'cmdSetDefaults
        '
        Me.cmdSetDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSetDefaults.Location = New System.Drawing.Point(136, 409)
        Me.cmdSetDefaults.Name = "cmdSetDefaults"
        Me.cmdSetDefaults.Size = New System.Drawing.Size(84, 24)
        Me.cmdSetDefaults.TabIndex = 11
        Me.cmdSetDefaults.Text = "Set Defaults"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(224, 409)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(64, 24)
        Me.cmdCancel.TabIndex = 15
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(291, 409)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(64, 24)
        Me.cmdSave.TabIndex = 14
        Me.cmdSave.Text = "Save"
        '
        'lblctlCmbPC
        '
        Me.lblctlCmbPC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblctlCmbPC.Location = New System.Drawing.Point(138, 392)
        Me.lblctlCmbPC.Name = "lblctlCmbPC"
        Me.lblctlCmbPC.Size = New System.Drawing.Size(78, 21)
        Me.lblctlCmbPC.TabIndex = 12
        Me.lblctlCmbPC.Text = "lblctlCmbPC"
        Me.lblctlCmbPC.Visible = False
        '
        'optDay
        '
        Me.optDay.Location = New System.Drawing.Point(8, 407)
        Me.optDay.Name = "optDay"
        Me.optDay.Size = New System.Drawing.Size(48, 22)
        Me.optDay.TabIndex = 12
        Me.optDay.Text = "Day"
        '
        'optGTC
        '
        Me.optGTC.Checked = True
        Me.optGTC.Location = New System.Drawing.Point(62, 407)
        Me.optGTC.Name = "optGTC"
        Me.optGTC.Size = New System.Drawing.Size(48, 23)
        Me.optGTC.TabIndex = 13
        Me.optGTC.TabStop = True
        Me.optGTC.Text = "GTC"
        '
        'fraSignalTypes
        '
        Me.fraSignalTypes.Controls.Add(Me.lstStrategies)
        Me.fraSignalTypes.Controls.Add(Me.lblReinforcedShort)
        Me.fraSignalTypes.Controls.Add(Me.lblReinforcedLong)
        Me.fraSignalTypes.Controls.Add(Me.lblShort)
        Me.fraSignalTypes.Controls.Add(Me.lblLong)
        Me.fraSignalTypes.Controls.Add(Me.lblPendingShort)
        Me.fraSignalTypes.Controls.Add(Me.lblPendingLong)
        Me.fraSignalTypes.Controls.Add(Me.chkSignalReinforced)
        Me.fraSignalTypes.Controls.Add(Me.chkSignalPendingExit)
        Me.fraSignalTypes.Controls.Add(Me.chkSignalExit)
        Me.fraSignalTypes.Controls.Add(Me.chkSignalEntry)
        Me.fraSignalTypes.Controls.Add(Me.chkSignalPending)
        Me.fraSignalTypes.Location = New System.Drawing.Point(4, 89)
        Me.fraSignalTypes.Name = "fraSignalTypes"
        Me.fraSignalTypes.Size = New System.Drawing.Size(350, 104)
        Me.fraSignalTypes.TabIndex = 16
        Me.fraSignalTypes.TabStop = False
        Me.fraSignalTypes.Text = "Signal Alert"
        '
        'lstStrategies
        '
        Me.lstStrategies.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstStrategies.Location = New System.Drawing.Point(203, 79)
        Me.lstStrategies.Name = "lstStrategies"
        Me.lstStrategies.Size = New System.Drawing.Size(143, 21)
        Me.lstStrategies.TabIndex = 19
        '
        'lblReinforcedShort
        '
        Me.lblReinforcedShort.ImageKey = "tshortControlBg.bmp"
        Me.lblReinforcedShort.ImageList = Me.ImageListShort
        Me.lblReinforcedShort.Location = New System.Drawing.Point(132, 82)
        Me.lblReinforcedShort.Name = "lblReinforcedShort"
        Me.lblReinforcedShort.Size = New System.Drawing.Size(26, 16)
        Me.lblReinforcedShort.TabIndex = 18
        '
        'ImageListShort
        '
        Me.ImageListShort.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
        Me.ImageListShort.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListShort.Images.SetKeyName(0, "PendingShortControlBg.bmp")
        Me.ImageListShort.Images.SetKeyName(1, "shortControlBg.bmp")
        Me.ImageListShort.Images.SetKeyName(2, "tshortControlBg.bmp")
        '
        'lblReinforcedLong
        '
        Me.lblReinforcedLong.ImageKey = "tlongControlBg.bmp"
        Me.lblReinforcedLong.ImageList = Me.ImageListLong
        Me.lblReinforcedLong.Location = New System.Drawing.Point(100, 82)
        Me.lblReinforcedLong.Name = "lblReinforcedLong"
        Me.lblReinforcedLong.Size = New System.Drawing.Size(26, 16)
        Me.lblReinforcedLong.TabIndex = 17
        '
        'ImageListLong
        '
        Me.ImageListLong.Images.AddRange(New System.Drawing.Image() {New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16), New System.Drawing.Bitmap(16, 16)})
        Me.ImageListLong.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListLong.Images.SetKeyName(0, "PendingLongControlBg.bmp")
        Me.ImageListLong.Images.SetKeyName(1, "longControlBg.bmp")
        Me.ImageListLong.Images.SetKeyName(2, "tlongControlBg.bmp")
        '
        'lblShort
        '
        Me.lblShort.ImageKey = "shortControlBg.bmp"
        Me.lblShort.ImageList = Me.ImageListShort
        Me.lblShort.Location = New System.Drawing.Point(132, 51)
        Me.lblShort.Name = "lblShort"
        Me.lblShort.Size = New System.Drawing.Size(26, 16)
        Me.lblShort.TabIndex = 16
        '
        'lblLong
        '
        Me.lblLong.ImageKey = "longControlBg.bmp"
        Me.lblLong.ImageList = Me.ImageListLong
        Me.lblLong.Location = New System.Drawing.Point(100, 51)
        Me.lblLong.Name = "lblLong"
        Me.lblLong.Size = New System.Drawing.Size(26, 16)
        Me.lblLong.TabIndex = 15
        '
        'lblPendingShort
        '
        Me.lblPendingShort.ImageKey = "PendingShortControlBg.bmp"
        Me.lblPendingShort.ImageList = Me.ImageListShort
        Me.lblPendingShort.Location = New System.Drawing.Point(132, 21)
        Me.lblPendingShort.Name = "lblPendingShort"
        Me.lblPendingShort.Size = New System.Drawing.Size(26, 16)
        Me.lblPendingShort.TabIndex = 12
        '
        'lblPendingLong
        '
        Me.lblPendingLong.ImageKey = "PendingLongControlBg.bmp"
        Me.lblPendingLong.ImageList = Me.ImageListLong
        Me.lblPendingLong.Location = New System.Drawing.Point(100, 21)
        Me.lblPendingLong.Name = "lblPendingLong"
        Me.lblPendingLong.Size = New System.Drawing.Size(26, 16)
        Me.lblPendingLong.TabIndex = 11
        '
        'chkSignalReinforced
        '
        Me.chkSignalReinforced.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSignalReinforced.ImageKey = "tlongControlBg.bmp"
        Me.chkSignalReinforced.ImageList = Me.ImageListLong
        Me.chkSignalReinforced.Location = New System.Drawing.Point(6, 77)
        Me.chkSignalReinforced.Name = "chkSignalReinforced"
        Me.chkSignalReinforced.Size = New System.Drawing.Size(104, 25)
        Me.chkSignalReinforced.TabIndex = 10
        Me.chkSignalReinforced.Text = "Reinforced"
        '
        'chkSignalPendingExit
        '
        Me.chkSignalPendingExit.Location = New System.Drawing.Point(203, 19)
        Me.chkSignalPendingExit.Name = "chkSignalPendingExit"
        Me.chkSignalPendingExit.Size = New System.Drawing.Size(108, 21)
        Me.chkSignalPendingExit.TabIndex = 9
        Me.chkSignalPendingExit.Text = "Pending Exit"
        '
        'chkSignalExit
        '
        Me.chkSignalExit.Location = New System.Drawing.Point(203, 48)
        Me.chkSignalExit.Name = "chkSignalExit"
        Me.chkSignalExit.Size = New System.Drawing.Size(73, 21)
        Me.chkSignalExit.TabIndex = 8
        Me.chkSignalExit.Text = "Exit"
        '
        'chkSignalEntry
        '
        Me.chkSignalEntry.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSignalEntry.ImageKey = "longControlBg.bmp"
        Me.chkSignalEntry.ImageList = Me.ImageListLong
        Me.chkSignalEntry.Location = New System.Drawing.Point(6, 46)
        Me.chkSignalEntry.Name = "chkSignalEntry"
        Me.chkSignalEntry.Size = New System.Drawing.Size(73, 25)
        Me.chkSignalEntry.TabIndex = 7
        Me.chkSignalEntry.Text = "Entry"
        '
        'chkSignalPending
        '
        Me.chkSignalPending.BackColor = System.Drawing.SystemColors.Control
        Me.chkSignalPending.FlatAppearance.MouseDownBackColor = System.Drawing.Color.White
        Me.chkSignalPending.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSignalPending.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSignalPending.ImageKey = "PendingLongControlBg.bmp"
        Me.chkSignalPending.ImageList = Me.ImageListLong
        Me.chkSignalPending.Location = New System.Drawing.Point(6, 19)
        Me.chkSignalPending.Name = "chkSignalPending"
        Me.chkSignalPending.Size = New System.Drawing.Size(85, 21)
        Me.chkSignalPending.TabIndex = 6
        Me.chkSignalPending.Text = "Pending"
        Me.chkSignalPending.UseVisualStyleBackColor = False
        '
        'fraPatternAlert
        '
        Me.fraPatternAlert.Controls.Add(Me.tdbPatterns)
        Me.fraPatternAlert.Controls.Add(Me.cmdClearAllPatterns)
        Me.fraPatternAlert.Controls.Add(Me.cmdSelectAllPatterns)
        Me.fraPatternAlert.Location = New System.Drawing.Point(360, 89)
        Me.fraPatternAlert.Name = "fraPatternAlert"
        Me.fraPatternAlert.Size = New System.Drawing.Size(350, 104)
        Me.fraPatternAlert.TabIndex = 21
        Me.fraPatternAlert.TabStop = False
        Me.fraPatternAlert.Text = "Pattern Alert"
        '
        'tdbPatterns
        '
        Me.tdbPatterns.AllowColMove = False
        Me.tdbPatterns.AllowColSelect = False
        Me.tdbPatterns.AllowRowSelect = False
        Me.tdbPatterns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tdbPatterns.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tdbPatterns.GroupByCaption = "Drag a column header here to group by that column"
        Me.tdbPatterns.Images.Add(New System.Drawing.Bitmap(16, 16))
        Me.tdbPatterns.Location = New System.Drawing.Point(6, 16)
        Me.tdbPatterns.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.tdbPatterns.Name = "tdbPatterns"
        Me.tdbPatterns.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.tdbPatterns.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.tdbPatterns.PreviewInfo.ZoomFactor = 75
        Me.tdbPatterns.RecordSelectors = False
        Me.tdbPatterns.Size = New System.Drawing.Size(266, 84)
        Me.tdbPatterns.TabIndex = 23
        Me.tdbPatterns.Text = "C1TrueDBGrid1"
        '
        'cmdClearAllPatterns
        '
        Me.cmdClearAllPatterns.Location = New System.Drawing.Point(280, 43)
        Me.cmdClearAllPatterns.Name = "cmdClearAllPatterns"
        Me.cmdClearAllPatterns.Size = New System.Drawing.Size(64, 24)
        Me.cmdClearAllPatterns.TabIndex = 22
        Me.cmdClearAllPatterns.Text = "Clear All"
        '
        'cmdSelectAllPatterns
        '
        Me.cmdSelectAllPatterns.Location = New System.Drawing.Point(280, 16)
        Me.cmdSelectAllPatterns.Name = "cmdSelectAllPatterns"
        Me.cmdSelectAllPatterns.Size = New System.Drawing.Size(64, 24)
        Me.cmdSelectAllPatterns.TabIndex = 21
        Me.cmdSelectAllPatterns.Text = "Select All"
        '
        'chkAlwaysActive
        '
        Me.chkAlwaysActive.Location = New System.Drawing.Point(207, 214)
        Me.chkAlwaysActive.Name = "chkAlwaysActive"
        Me.chkAlwaysActive.Size = New System.Drawing.Size(112, 26)
        Me.chkAlwaysActive.TabIndex = 15
        Me.chkAlwaysActive.Text = "Always Active"
        '
        'optBoth
        '
        Me.optBoth.Checked = True
        Me.optBoth.Location = New System.Drawing.Point(6, 19)
        Me.optBoth.Name = "optBoth"
        Me.optBoth.Size = New System.Drawing.Size(48, 22)
        Me.optBoth.TabIndex = 16
        Me.optBoth.TabStop = True
        Me.optBoth.Text = "Both"
        '
        'optLong
        '
        Me.optLong.Location = New System.Drawing.Point(69, 19)
        Me.optLong.Name = "optLong"
        Me.optLong.Size = New System.Drawing.Size(57, 22)
        Me.optLong.TabIndex = 17
        Me.optLong.Text = "Long"
        '
        'optShort
        '
        Me.optShort.Location = New System.Drawing.Point(132, 19)
        Me.optShort.Name = "optShort"
        Me.optShort.Size = New System.Drawing.Size(57, 22)
        Me.optShort.TabIndex = 18
        Me.optShort.Text = "Short"
        '
        'fraSignalDirection
        '
        Me.fraSignalDirection.Controls.Add(Me.optShort)
        Me.fraSignalDirection.Controls.Add(Me.optLong)
        Me.fraSignalDirection.Controls.Add(Me.optBoth)
        Me.fraSignalDirection.Location = New System.Drawing.Point(4, 199)
        Me.fraSignalDirection.Name = "fraSignalDirection"
        Me.fraSignalDirection.Size = New System.Drawing.Size(192, 45)
        Me.fraSignalDirection.TabIndex = 17
        Me.fraSignalDirection.TabStop = False
        Me.fraSignalDirection.Text = "Signal Alert Direction"
        '
        'fraAlertType
        '
        Me.fraAlertType.Controls.Add(Me.optIndicator)
        Me.fraAlertType.Controls.Add(Me.optPattern)
        Me.fraAlertType.Controls.Add(Me.optSignal)
        Me.fraAlertType.Location = New System.Drawing.Point(4, 44)
        Me.fraAlertType.Name = "fraAlertType"
        Me.fraAlertType.Size = New System.Drawing.Size(350, 45)
        Me.fraAlertType.TabIndex = 19
        Me.fraAlertType.TabStop = False
        Me.fraAlertType.Text = "Alert Type"
        '
        'optIndicator
        '
        Me.optIndicator.Location = New System.Drawing.Point(203, 16)
        Me.optIndicator.Name = "optIndicator"
        Me.optIndicator.Size = New System.Drawing.Size(70, 22)
        Me.optIndicator.TabIndex = 18
        Me.optIndicator.Text = "Indicator"
        '
        'optPattern
        '
        Me.optPattern.Location = New System.Drawing.Point(109, 16)
        Me.optPattern.Name = "optPattern"
        Me.optPattern.Size = New System.Drawing.Size(60, 22)
        Me.optPattern.TabIndex = 17
        Me.optPattern.Text = "Pattern"
        '
        'optSignal
        '
        Me.optSignal.Checked = True
        Me.optSignal.Location = New System.Drawing.Point(6, 16)
        Me.optSignal.Name = "optSignal"
        Me.optSignal.Size = New System.Drawing.Size(66, 22)
        Me.optSignal.TabIndex = 16
        Me.optSignal.TabStop = True
        Me.optSignal.Text = "Signal"
        '
        'fraIndicatorAlert
        '
        Me.fraIndicatorAlert.Controls.Add(Me.lblShortCondition)
        Me.fraIndicatorAlert.Controls.Add(Me.lblLongCondition)
        Me.fraIndicatorAlert.Controls.Add(Me.txtShortIndicator)
        Me.fraIndicatorAlert.Controls.Add(Me.txtLongIndicator)
        Me.fraIndicatorAlert.Controls.Add(Me.cmdShortFormula)
        Me.fraIndicatorAlert.Controls.Add(Me.cmdLongFormula)
        Me.fraIndicatorAlert.Location = New System.Drawing.Point(716, 89)
        Me.fraIndicatorAlert.Name = "fraIndicatorAlert"
        Me.fraIndicatorAlert.Size = New System.Drawing.Size(350, 104)
        Me.fraIndicatorAlert.TabIndex = 22
        Me.fraIndicatorAlert.TabStop = False
        Me.fraIndicatorAlert.Text = "Indicator Alert"
        '
        'lblShortCondition
        '
        Me.lblShortCondition.AutoSize = True
        Me.lblShortCondition.Location = New System.Drawing.Point(6, 49)
        Me.lblShortCondition.Name = "lblShortCondition"
        Me.lblShortCondition.Size = New System.Drawing.Size(82, 13)
        Me.lblShortCondition.TabIndex = 25
        Me.lblShortCondition.Text = "Short Condition:"
        '
        'lblLongCondition
        '
        Me.lblLongCondition.AutoSize = True
        Me.lblLongCondition.Location = New System.Drawing.Point(6, 23)
        Me.lblLongCondition.Name = "lblLongCondition"
        Me.lblLongCondition.Size = New System.Drawing.Size(81, 13)
        Me.lblLongCondition.TabIndex = 23
        Me.lblLongCondition.Text = "Long Condition:"
        '
        'txtShortIndicator
        '
        Me.txtShortIndicator.Location = New System.Drawing.Point(93, 46)
        Me.txtShortIndicator.Name = "txtShortIndicator"
        Me.txtShortIndicator.Size = New System.Drawing.Size(181, 20)
        Me.txtShortIndicator.TabIndex = 24
        '
        'txtLongIndicator
        '
        Me.txtLongIndicator.Location = New System.Drawing.Point(93, 20)
        Me.txtLongIndicator.Name = "txtLongIndicator"
        Me.txtLongIndicator.Size = New System.Drawing.Size(181, 20)
        Me.txtLongIndicator.TabIndex = 23
        '
        'cmdShortFormula
        '
        Me.cmdShortFormula.Location = New System.Drawing.Point(280, 43)
        Me.cmdShortFormula.Name = "cmdShortFormula"
        Me.cmdShortFormula.Size = New System.Drawing.Size(64, 24)
        Me.cmdShortFormula.TabIndex = 22
        Me.cmdShortFormula.Text = "Formula"
        '
        'cmdLongFormula
        '
        Me.cmdLongFormula.Location = New System.Drawing.Point(280, 16)
        Me.cmdLongFormula.Name = "cmdLongFormula"
        Me.cmdLongFormula.Size = New System.Drawing.Size(64, 24)
        Me.cmdLongFormula.TabIndex = 21
        Me.cmdLongFormula.Text = "Formula"
        '
        'frmEditAlert
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(356, 436)
        Me.Controls.Add(Me.fraIndicatorAlert)
        Me.Controls.Add(Me.cmdSetDefaults)
        Me.Controls.Add(Me.fraPatternAlert)
        Me.Controls.Add(Me.fraAlertType)
        Me.Controls.Add(Me.fraSignalDirection)
        Me.Controls.Add(Me.fraSignalTypes)
        Me.Controls.Add(Me.optGTC)
        Me.Controls.Add(Me.chkAlwaysActive)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.txtSymbol)
        Me.Controls.Add(Me.optDay)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.fraActions)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.lblDirection)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.lblSymbol)
        Me.Controls.Add(Me.lstDirection)
        Me.Controls.Add(Me.lstRTField)
        Me.Controls.Add(Me.lblctlCmbPC)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmEditAlert"
        Me.Text = "Indicator Alert"
        Me.fraActions.ResumeLayout(False)
        Me.fraActions.PerformLayout()
        Me.fraSignalTypes.ResumeLayout(False)
        Me.fraPatternAlert.ResumeLayout(False)
        CType(Me.tdbPatterns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSignalDirection.ResumeLayout(False)
        Me.fraAlertType.ResumeLayout(False)
        Me.fraIndicatorAlert.ResumeLayout(False)
        Me.fraIndicatorAlert.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fdFileBrowser As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblSymbol As System.Windows.Forms.Label
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Friend WithEvents lblDirection As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents fraActions As System.Windows.Forms.GroupBox
    Friend WithEvents cmdTestWAV As System.Windows.Forms.Button
    Friend WithEvents txtSymbol As System.Windows.Forms.TextBox
    Friend WithEvents lstRTField As System.Windows.Forms.ComboBox
    Friend WithEvents lstDirection As System.Windows.Forms.ComboBox
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents chkPlaySound As System.Windows.Forms.CheckBox
    Friend WithEvents chkMsgBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlertList As System.Windows.Forms.CheckBox
    Friend WithEvents lstWAVFile As System.Windows.Forms.ComboBox
    Friend WithEvents cmdBrowseWAV As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblctlCmbPC As System.Windows.Forms.Label
    Friend WithEvents optDay As System.Windows.Forms.RadioButton
    Friend WithEvents optGTC As System.Windows.Forms.RadioButton
    Friend WithEvents cmdSetDefaults As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
End Class
