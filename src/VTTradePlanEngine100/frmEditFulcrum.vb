Imports DravoNo

''' <summary>
''' The fulcrum editor opened from a chart: the fulcrum's line (its two points and level), the
''' trade plan template it starts, the side and quantity, and its settings (ctlFulcrumSettings).
''' Add or Update validates through OnValidate and hands the fulcrum to the fulcrum manager.
''' </summary>
Friend Class frmEditFulcrum
    Inherits DravoNo.frmBase

    Public Event OnAddFulcrum()
    Public Event OnCancelEdit()
    Public Event OnUpdateFulcrum()
    Public Event OnUpdateGraph()
    ''' <summary>
    ''' nError is ByRef, so a handler reports its verdict by setting it. With no handler attached,
    ''' nError keeps the enum's default value.
    ''' </summary>
    Public Event OnValidate(ByRef nValidationError As frmBlockFulcrum.enuFulcrumValidationError)

    Friend WithEvents lblLevel As Label
    Friend WithEvents lblTemplate As Label
    Friend WithEvents cmbTemplates As ComboBox
    Friend WithEvents optLong As RadioButton
    Friend WithEvents optShort As RadioButton
    Friend WithEvents optBoth As RadioButton
    Friend WithEvents lblQuantity As Label
    Friend WithEvents txtQuantity As TextBox
    Friend WithEvents chkSaveDefaults As CheckBox
    Friend WithEvents ctlFulcrumSettings As ctlFulcrumSettings
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    ''' <summary>
    ''' Initialize writes to this fulcrum at once, so it must not be Nothing. GetValues changes it
    ''' in place rather than making a copy.
    ''' </summary>
    Private moFulcrum As IFulcrum
    Private moGraph As IOTGraph
    Private moDP As CNSDPBase
    ''' <summary>
    ''' Decides both the OK button's text and whether OK raises OnAddFulcrum or OnUpdateFulcrum.
    ''' </summary>
    Private mbNew As Boolean
    ''' <summary>
    ''' Set before an edit ends, so the FormClosing that follows Close does not raise OnCancelEdit a
    ''' second time.
    ''' </summary>
    Private mbDone As Boolean

    Public Sub New()
        lblLevel = New Label : lblTemplate = New Label : cmbTemplates = New ComboBox
        optLong = New RadioButton : optShort = New RadioButton : optBoth = New RadioButton
        lblQuantity = New Label : txtQuantity = New TextBox : chkSaveDefaults = New CheckBox
        ctlFulcrumSettings = New ctlFulcrumSettings : cmdOK = New Button : cmdCancel = New Button
        lblLevel.SetBounds(8, 8, 480, 18)
        lblTemplate.SetBounds(8, 34, 80, 18) : cmbTemplates.SetBounds(90, 32, 200, 21)
        cmbTemplates.DropDownStyle = ComboBoxStyle.DropDownList
        optLong.SetBounds(300, 32, 60, 21) : optShort.SetBounds(360, 32, 60, 21) : optBoth.SetBounds(420, 32, 60, 21)
        lblQuantity.SetBounds(8, 62, 80, 18) : txtQuantity.SetBounds(90, 60, 80, 21)
        chkSaveDefaults.SetBounds(200, 60, 200, 21)
        ctlFulcrumSettings.Location = New Point(4, 88)
        cmdOK.SetBounds(330, 276, 75, 25) : cmdCancel.SetBounds(410, 276, 75, 25)
        Me.Controls.AddRange(New Control() {lblLevel, lblTemplate, cmbTemplates, optLong, optShort, optBoth, lblQuantity, txtQuantity, chkSaveDefaults, ctlFulcrumSettings, cmdOK, cmdCancel})
        Me.ClientSize = New Size(510, 308)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Fulcrum")
        lblTemplate.Text = TL("Trade plan")
        optLong.Text = TL("Long")
        optShort.Text = TL("Short")
        optBoth.Text = TL("Both")
        lblQuantity.Text = TL("Quantity")
        chkSaveDefaults.Text = TL("Save settings as defaults")
        ' Reads mbNew at the time it runs, giving Add for a new fulcrum and Update otherwise.
        cmdOK.Text = If(mbNew, TL("Add"), TL("Update"))
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>Opens the editor on a fulcrum drawn on a chart (bNew) or one already working.</summary>
    Public Sub Initialize(ByVal oTradePlanManager As ITradePlanManager, ByVal colTemplates As List(Of String), ByVal oOrderSupport As IOrderSupport, _
                          ByVal oDP As CNSDPBase, ByVal oSymbol As INSSymbol, ByVal oFulcrum As IFulcrum, ByVal oGraph As IOTGraph, _
                          ByVal sBroker As String, ByVal sAccount As String, ByVal nParentHandle As Integer, ByVal sProfile As String, _
                          ByVal bNew As Boolean, ByVal nLastRec As Integer)
        moFulcrum = oFulcrum
        moGraph = oGraph
        moDP = oDP
        mbNew = bNew
        moFulcrum.Broker = sBroker
        moFulcrum.AccountName = sAccount
        cmbTemplates.Items.Clear()
        For Each sName As String In colTemplates
            cmbTemplates.Items.Add(sName)
        Next
        ' IndexOf returns -1 when the fulcrum's plan is not in the list, which clears the
        ' selection. The next line then falls back to the first template. With an empty list
        ' nothing is selected, and GetValues leaves TradePlan as it was.
        cmbTemplates.SelectedIndex = cmbTemplates.Items.IndexOf(oFulcrum.TradePlan)
        If cmbTemplates.SelectedIndex < 0 AndAlso cmbTemplates.Items.Count > 0 Then cmbTemplates.SelectedIndex = 0
        ' The settings control is set up first, so that RefreshValues can fill it with the
        ' fulcrum's values.
        ctlFulcrumSettings.Initialize(oFulcrum, False, Nothing)
        RefreshValues()
    End Sub

    ''' <summary>Shows the fulcrum's level, side and quantity as they stand.</summary>
    Public Sub RefreshValues()
        If moFulcrum Is Nothing Then Exit Sub
        lblLevel.Text = TL("Level %1 (from %2 on %3 to %4 on %5)", moFulcrum.FulcrumLevel, moFulcrum.Price1, moFulcrum.Date1, moFulcrum.Price2, moFulcrum.Date2)
        ' Setting Checked raises CheckedChanged, so refreshing the side can also raise
        ' OnUpdateGraph.
        optLong.Checked = (moFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuLong)
        optShort.Checked = (moFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuShort)
        optBoth.Checked = (moFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuBoth)
        txtQuantity.Text = moFulcrum.InitialQuantity.ToString()
        ctlFulcrumSettings.RefreshValues(moFulcrum)
    End Sub

    ''' <summary>The edited fulcrum, its chart drawing and data, whether to save the settings as defaults, and whether it is new.</summary>
    Public Sub GetValues(ByRef oFulcrum As IFulcrum, ByRef oGraph As IOTGraph, ByRef oDP As CNSDPBase, ByRef bSaveDefaults As Boolean, ByRef bNew As Boolean)
        ' Copies the form into moFulcrum and then hands back the stored references. Callers read
        ' the result through the ByRef arguments.
        Dim fQuantity As Single
        If moFulcrum IsNot Nothing Then
            If cmbTemplates.SelectedItem IsNot Nothing Then moFulcrum.TradePlan = CStr(cmbTemplates.SelectedItem)
            If optLong.Checked Then moFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuLong
            If optShort.Checked Then moFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuShort
            If optBoth.Checked Then moFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuBoth
            ' The quantity is written only when it parses, so text such as "abc" keeps the old
            ' value.
            If Single.TryParse(txtQuantity.Text, fQuantity) Then moFulcrum.InitialQuantity = fQuantity
            With ctlFulcrumSettings
                ' The list index is cast straight to the enum, so the order of the list items must
                ' match the enum's values.
                moFulcrum.ArmedRule = CType(.lstArmWhen.SelectedIndex, IFulcrum.enuFulcrumArmedRule)
                moFulcrum.TradeRule = CType(.lstTradeWhen.SelectedIndex, IFulcrum.enuFulcrumTradeRule)
                moFulcrum.ArmWithinZone = .chkArmWithinZone.Checked
                moFulcrum.AlwaysActive = .optActiveIndefinite.Checked
                ' A property passed ByRef is copied back after the call. Because TryParse sets 0
                ' on failure, unparsable text here stores 0, unlike the quantity above. The same
                ' holds for the other TryParse lines below.
                Integer.TryParse(.txtPeriodsActive.Text, moFulcrum.PeriodsActive)
                Integer.TryParse(.txtReActivateCount.Text, moFulcrum.ReActivateCount)
                moFulcrum.AdjustPosition = .chkAdjust.Checked
                moFulcrum.FulcrumCushionActive = .chkFulcrumCushion.Checked
                Single.TryParse(.txtFulcrumCushion.Text, moFulcrum.FulcrumCushion)
                ' Combo index 0 maps to enum value 1. With no selection (-1), the stored value is
                ' 0.
                moFulcrum.FulcrumCushionUnit = CType(.cmbFulcrumCushionUnits.SelectedIndex + 1, IOrder.enuOffsetUnit)
                moFulcrum.TradingCushionActive = .chkTradingCushion.Checked
                Single.TryParse(.txtTradingCushion.Text, moFulcrum.TradingCushion)
                moFulcrum.TradingCushionUnit = CType(.cmbTradingCushionUnits.SelectedIndex + 1, IOrder.enuOffsetUnit)
                Integer.TryParse(.txtATRPeriods.Text, moFulcrum.ATRPeriods)
            End With
        End If
        oFulcrum = moFulcrum
        oGraph = moGraph
        oDP = moDP
        bSaveDefaults = chkSaveDefaults.Checked
        bNew = mbNew
    End Sub

    ''' <summary>
    ''' Checks run in order. The settings control's own input check comes first, then the owner's
    ''' OnValidate. Cushion errors stop the edit, while fire-on-submit asks the user whether to go
    ''' on. Only then is the fulcrum added or updated.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim sError As String = String.Empty
        Dim nError As frmBlockFulcrum.enuFulcrumValidationError
        If Not ctlFulcrumSettings.ValidateInput(sError) Then
            MsgBox(TL(sError), MsgBoxStyle.Exclamation, TL("Fulcrum"))
            Exit Sub
        End If
        RaiseEvent OnValidate(nError)
        Select Case nError
            Case frmBlockFulcrum.enuFulcrumValidationError.enuTradingCushionInvalid
                MsgBox(TL("The trading cushion lies beyond the fulcrum cushion."), MsgBoxStyle.Exclamation, TL("Fulcrum"))
                Exit Sub
            Case frmBlockFulcrum.enuFulcrumValidationError.enuFulcrumCushionInvalid
                MsgBox(TL("The fulcrum cushion is not valid for this chart."), MsgBoxStyle.Exclamation, TL("Fulcrum"))
                Exit Sub
            Case frmBlockFulcrum.enuFulcrumValidationError.enuFireOnSubmit
                If MsgBox(TL("The price is already through the fulcrum; it will fire as soon as it is submitted. Continue?"), MsgBoxStyle.YesNo, TL("Fulcrum")) <> MsgBoxResult.Yes Then Exit Sub
        End Select
        ' Set before the event and Close, so the closing handler treats this close as finished
        ' rather than cancelled.
        mbDone = True
        If mbNew Then
            RaiseEvent OnAddFulcrum()
        Else
            RaiseEvent OnUpdateFulcrum()
        End If
        ' The manager lets go of the editor once it has the fulcrum: the edit session is over.
        If Not IsDisposed Then Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        ' Marked done first so that Close does not raise OnCancelEdit again. IsDisposed is checked
        ' because a handler may already have disposed the form.
        mbDone = True
        RaiseEvent OnCancelEdit()
        If Not IsDisposed Then Close()
    End Sub

    ''' <summary>
    ''' Both the radio being unchecked and the one being checked raise CheckedChanged, so one change
    ''' of side can raise OnUpdateGraph twice.
    ''' </summary>
    Private Sub SettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optLong.CheckedChanged, optShort.CheckedChanged, optBoth.CheckedChanged
        RaiseEvent OnUpdateGraph()
    End Sub

    ''' <summary>Closing the window is cancelling the edit.</summary>
    Private Sub frmEditFulcrum_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user counts as a cancel. Other close reasons, and closes after OK or
        ' Cancel, raise nothing.
        If Not mbDone AndAlso e.CloseReason = CloseReason.UserClosing Then
            mbDone = True
            RaiseEvent OnCancelEdit()
        End If
    End Sub

End Class
