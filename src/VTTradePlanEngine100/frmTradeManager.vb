Imports DravoNo
Imports EvveRen

''' <summary>
''' Trade Manager: the window of the trade plan of one symbol. Its Trade Manager tab is the trade
''' panel (ctlTrade: positions, the current and next step's conditions and orders, quick orders and
''' quick stops, Submit); on its Trade Plan tab the plan is chosen from a template (long or short
''' side) and looked over step by step; its Trade Log tab is the symbol's trade summary
''' (ctlTradeSummary); its Option Finder tab, with the options module, hosts the option finder.
''' The trade plan manager opens it (Initialize, ShowUI), feeds it live data (DP) and positions, and
''' handles what it raises.
''' </summary>
Public Class frmTradeManager
    Inherits DravoNo.frmBase

    Public Event OnCloneTradePlan(ByVal oSourcePlan As ITradePlan, ByRef oClone As ITradePlan)
    ''' <summary>
    ''' Raised with the chosen template, the profile name, the checked side and the last close;
    ''' bCopyLongPlan goes in as the window's current setting.
    ''' </summary>
    Public Event OnLoadTemplate(ByVal sTemplate As String, ByVal sProfile As String, ByVal bLong As Boolean, ByVal dLastClose As Double, ByRef bCopyLongPlan As Boolean)
    ''' <summary>
    ''' Handlers may replace the plan through the ByRef oTradePlan. UpdateTradePlan passes its own
    ''' moTradePlan field, so a replacement becomes the session's plan.
    ''' </summary>
    Public Event OnPositionCheck(ByVal oDP As CNSDPBase, ByRef oTradePlan As ITradePlan, ByRef bApplied As Boolean)
    Public Event OnSessionClosed()
    Public Event OnSubmitPlan()
    ''' <summary>
    ''' Handlers report a problem through nError or sError, and SubmitPlan stops when either one is
    ''' set.
    ''' </summary>
    Public Event OnValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String)
    Public Event OnViewQuickTrade(ByVal oDP As CNSDPBase)

    Friend WithEvents tabManager As TabControl
    Friend WithEvents tabTrade As TabPage
    Friend WithEvents ctlTrade As ctlTrade
    Friend WithEvents tabTradeLog As TabPage
    Friend WithEvents ctlTradeSummary As ctlTradeSummary
    Friend WithEvents tabTradePlan As TabPage
    Friend WithEvents tabOptionFinder As TabPage
    Friend WithEvents lblSymbol As Label
    Friend WithEvents cmbTemplates As ComboBox
    Friend WithEvents cmdEditTemplate As Button
    Friend WithEvents optLong As RadioButton
    Friend WithEvents optShort As RadioButton
    Friend WithEvents lblQuantity As Label
    Friend WithEvents txtQuantity As TextBox
    Friend WithEvents ctlPlanViewer As ctlTradePlanViewer
    Friend WithEvents cmdSubmit As Button
    Friend WithEvents cmdQuickTrade As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents ctlOptionFinder As ctlOptionFinder

    Private moManager As ITradePlanManager
    Private moTradePlan As ITradePlan
    Private moDP As CNSDPBase
    Private moSymbol As INSSymbol
    Private moOrderSupport As IOrderSupport
    Private moOTUtility As IOTUtility
    Private moPositionManager As IPositionManager
    ''' <summary>
    ''' Set by UpdateTradePlan and handed back through GetValues and CopyLongPlan. SubmitPlan writes
    ''' it back to itself through GetValues.
    ''' </summary>
    Private mbCopyLongPlan As Boolean
    ''' <summary>
    ''' Reset by Initialize, set from UpdateTradePlan's bSubmitted and by a successful SubmitPlan,
    ''' and read through PlanSubmitted.
    ''' </summary>
    Private mbPlanSubmitted As Boolean
    ''' <summary>
    ''' True while the window sets its own controls. Template and side changes then load nothing,
    ''' and the trade panel's layout events do not resize the window.
    ''' </summary>
    Private mbLoading As Boolean
    ''' <summary>
    ''' Set only by Shutdown, so that its Close gets past the FormClosing handler instead of being
    ''' turned into OnSessionClosed.
    ''' </summary>
    Private mbShutdown As Boolean

    Public Sub New()
        tabManager = New TabControl
        tabTrade = New TabPage
        ctlTrade = New ctlTrade
        tabTradeLog = New TabPage
        ctlTradeSummary = New ctlTradeSummary
        tabTradePlan = New TabPage
        tabOptionFinder = New TabPage
        lblSymbol = New Label
        cmbTemplates = New ComboBox
        cmdEditTemplate = New Button
        optLong = New RadioButton
        optShort = New RadioButton
        lblQuantity = New Label
        txtQuantity = New TextBox
        ctlPlanViewer = New ctlTradePlanViewer
        cmdSubmit = New Button
        cmdQuickTrade = New Button
        cmdCancel = New Button

        ' Layout is held until every control is placed; ResumeLayout(False) resumes without
        ' forcing an immediate layout pass.
        Me.SuspendLayout()
        lblSymbol.SetBounds(8, 10, 200, 20)
        cmbTemplates.SetBounds(210, 6, 200, 21)
        ' A drop-down list allows only listed names, so SelectedItem is always a template name or
        ' Nothing.
        cmbTemplates.DropDownStyle = ComboBoxStyle.DropDownList
        cmdEditTemplate.SetBounds(414, 5, 60, 23)
        optLong.SetBounds(480, 6, 60, 21)
        optShort.SetBounds(540, 6, 60, 21)
        lblQuantity.SetBounds(8, 36, 60, 20)
        txtQuantity.SetBounds(70, 34, 80, 21)
        ctlPlanViewer.SetBounds(8, 62, 640, 240)
        ' Anchored on all four sides, the plan viewer grows and shrinks with the tab page, while
        ' the buttons below keep to its bottom-right corner.
        ctlPlanViewer.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        cmdSubmit.SetBounds(408, 310, 75, 25)
        cmdQuickTrade.SetBounds(488, 310, 75, 25)
        cmdCancel.SetBounds(568, 310, 75, 25)
        cmdSubmit.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdQuickTrade.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ' The page has its size in the window before its anchored controls are added, so they stay on it.
        tabTradePlan.Size = New Size(656, 344)
        tabTradePlan.Controls.AddRange(New Control() {lblSymbol, cmbTemplates, cmdEditTemplate, optLong, optShort, lblQuantity, txtQuantity, ctlPlanViewer, cmdSubmit, cmdQuickTrade, cmdCancel})
        ctlTrade.Location = New Point(4, 4)
        ctlTrade.Name = "ctlTrade"
        ' The trade panel is not docked. FitTradePanel gives it its content size, and the tab
        ' scrolls whatever the window cannot show.
        tabTrade.AutoScroll = True
        tabTrade.Controls.Add(ctlTrade)
        ctlTradeSummary.Dock = DockStyle.Fill
        ctlTradeSummary.Name = "ctlTradeSummary"
        tabTradeLog.Controls.Add(ctlTradeSummary)
        tabManager.TabPages.Add(tabTrade)
        tabManager.TabPages.Add(tabTradePlan)
        tabManager.TabPages.Add(tabTradeLog)
        ' The option finder is the options module's: without it the window has none.
        If modTradePlanEngine.goSecurity IsNot Nothing AndAlso modTradePlanEngine.goSecurity.AuthorizedOptionsModule() Then
            ctlOptionFinder = New ctlOptionFinder
            ctlOptionFinder.Dock = DockStyle.Fill
            tabOptionFinder.Controls.Add(ctlOptionFinder)
            ' The tab is added only for an authorized options module. Otherwise ctlOptionFinder
            ' stays Nothing, ShowUI ignores a request for this tab and OnOptionFinder stays False.
            tabManager.TabPages.Add(tabOptionFinder)
        End If
        tabManager.Dock = DockStyle.Fill
        Me.Controls.Add(tabManager)
        Me.ClientSize = New Size(664, 370)
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Trade Manager")
        tabTrade.Text = TL("Trade Manager")
        tabTradePlan.Text = TL("Trade Plan")
        tabTradeLog.Text = TL("Trade Log")
        ' The Option Finder page gets its caption even when it was not added to the tab control.
        tabOptionFinder.Text = TL("Option Finder")
        optLong.Text = TL("Long")
        optShort.Text = TL("Short")
        cmdEditTemplate.Text = TL("Edit")
        lblQuantity.Text = TL("Quantity")
        cmdSubmit.Text = TL("Submit")
        cmdQuickTrade.Text = TL("Quick Trade")
        cmdCancel.Text = TL("Close")
    End Sub

    ''' <summary>
    ''' Takes the session: the plan to show (a clone the manager gave), the templates that may be
    ''' loaded into it, the symbol's data and positions. oIndicatorLib, the orders and nQuantity
    ''' are the chart's context for the option finder.
    ''' </summary>
    Public Sub Initialize(ByVal oManager As ITradePlanManager, ByVal colTemplates As List(Of String), ByVal oTradePlan As ITradePlan, _
                          ByVal oPositionManager As IPositionManager, ByVal oSymbol As INSSymbol, ByVal oDataManager As IDataManager, _
                          ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal oOTUtility As IOTUtility, _
                          ByVal oOrderSupport As IOrderSupport, ByVal colStops As SortedList, ByVal colParentOrders As List(Of IOrder), _
                          ByVal colOrders As List(Of IOrder), ByVal colPositions As List(Of IPosition), ByVal nQuantity As Integer)
        ' Raised first so that filling the template list and checking a side below do not raise
        ' OnLoadTemplate through their change handlers.
        mbLoading = True
        ' A reused window starts neither shut down nor submitted.
        mbShutdown = False
        mbPlanSubmitted = False
        moManager = oManager
        moTradePlan = oTradePlan
        moDP = oDP
        moSymbol = oSymbol
        moOTUtility = oOTUtility
        moOrderSupport = oOrderSupport
        moPositionManager = oPositionManager
        lblSymbol.Text = oTradePlan.Symbol
        cmbTemplates.Items.Clear()
        For Each sTemplate As String In colTemplates
            cmbTemplates.Items.Add(sTemplate)
        Next
        ' Selects the plan's template by name. IndexOf gives -1 when the name is not listed, which
        ' leaves no template selected.
        cmbTemplates.SelectedIndex = cmbTemplates.Items.IndexOf(oTradePlan.TradePlanBase)
        ' Both buttons are set from the plan's side, so exactly one is checked whatever was
        ' checked before.
        optLong.Checked = oTradePlan.LongSide
        optShort.Checked = Not oTradePlan.LongSide
        ' The quantity is shown unsigned: an InitialQuantity of -200 shows as 200.
        txtQuantity.Text = Math.Abs(oTradePlan.InitialQuantity).ToString()
        ctlPlanViewer.Initialize(ctlTradePlanViewer.enuViewMode.enuReadOnly, False)

        ' The trade panel: its quick stop settings are the brokerage's.
        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        ' The settings store is disposed even when the panel's Initialize throws.
        Try
            ctlTrade.Initialize(oPositionManager, oSymbol, oDataManager, oDP, oOTUtility, oOrderSupport, colStops, oIni, 0)
        Finally
            oIni.Dispose()
        End Try
        ctlTrade.SetExpandCollapse(True)
        ' The panel shows the plan at its current step.
        ctlTrade.UpdateTradePlan(oTradePlan, oTradePlan.CurrentStep, 0)
        ' Called after the fields above are set, since ShowTradeLog reads moTradePlan and moDP.
        ShowTradeLog(oIndicatorLib)
        ' From here on, layout events refit the window; ShowUI does the first fit.
        mbLoading = False
    End Sub

    ''' <summary>The Trade Log tab: the symbol's orders and positions at the broker, with the plan's pending orders.</summary>
    Private Sub ShowTradeLog(ByVal oIndicatorLib As CIndicatorLibBase)
        ' Only the four identifying fields are filled; sDisplaySymbol keeps its default.
        Dim tSymbol As tSymbol
        Dim oClient As IBrokerClient = VTUtility100.modUtilityMain.goBrokerManager.DefaultBroker
        ' Without a default broker or a plan, the Trade Log tab is left as it was.
        If oClient Is Nothing OrElse moTradePlan Is Nothing Then Exit Sub
        tSymbol.sSymbol = moTradePlan.Symbol
        tSymbol.sCountry = moTradePlan.Country
        tSymbol.sExchange = moTradePlan.Exchange
        tSymbol.nSymbolType = moTradePlan.SymbolType
        frmTradeSummary.ShowSummary(ctlTradeSummary, oClient, moTradePlan.AccountName, tSymbol, moTradePlan, moDP, oIndicatorLib)
    End Sub

    ''' <summary>Shows the window on the tab the interface names, with the plan's step selected.</summary>
    Public Sub ShowUI(ByVal nTradeInterface As modBrokerageUtility.enuTradeInterface, ByVal bAddStop As Boolean, ByVal nSelectedStep As Integer, ByVal nOptionItem As Integer)
        Select Case nTradeInterface
            Case modBrokerageUtility.enuTradeInterface.OptionFinderTab
                ' When the options module gave no tab, the selection stays where it was.
                If tabManager.TabPages.Contains(tabOptionFinder) Then tabManager.SelectedTab = tabOptionFinder
            Case modBrokerageUtility.enuTradeInterface.TradePlans
                tabManager.SelectedTab = tabTradePlan
            Case modBrokerageUtility.enuTradeInterface.TradeLogTab
                tabManager.SelectedTab = tabTradeLog
            Case Else
                ' Any other interface opens the Trade Manager tab.
                tabManager.SelectedTab = tabTrade
        End Select
        ctlPlanViewer.DisplayTradePlan(moTradePlan, moDP, COrderUtils.DefaultRoute, nSelectedStep, -1)
        ' A negative nOptionItem leaves the trade panel's selections as they are.
        If nOptionItem >= 0 Then ctlTrade.SetSelections(nSelectedStep, nOptionItem, -1)
        Me.Show()
        Me.BringToFront()
        ' Fitted after Show, so that the screen found for the window and the tab's client size are
        ' those of the shown window.
        FitTradePanel()
    End Sub

    ''' <summary>
    ''' The window takes the trade panel's size (its widest line, its height with the view expanded
    ''' or collapsed) as far as the screen allows; the tab scrolls the rest.
    ''' </summary>
    Private Sub FitTradePanel()
        ' The panel always takes its content size, even when its tab is not shown, so the tab's
        ' scrolling matches it.
        Dim nWidth As Integer = ctlTrade.ActualWidth()
        ctlTrade.Size = New Size(nWidth, ctlTrade.ActualHeight())
        ' The window itself is resized only while the Trade Manager tab is shown.
        If tabManager.SelectedTab IsNot tabTrade Then Exit Sub
        Dim oArea As Rectangle = Screen.FromControl(Me).WorkingArea
        ' The width is the panel plus the tab control's border width plus 8, and never narrower
        ' than now. A panel 700 wide with 8 of border needs 716, which is wider than 664, so 716
        ' is used.
        Dim nClientWidth As Integer = Math.Max(Me.ClientSize.Width, nWidth + (tabManager.Width - tabTrade.ClientSize.Width) + 8)
        ' The height follows the panel and may shrink: a panel 400 high with 30 of tab header and
        ' border gives 438.
        Dim nClientHeight As Integer = ctlTrade.Height + (tabManager.Height - tabTrade.ClientSize.Height) + 8
        ' Capped to the working area less 40 and 80. On a 1920 by 1040 area, a height of 1100
        ' becomes 960, and the tab scrolls the rest.
        Me.ClientSize = New Size(Math.Min(nClientWidth, oArea.Width - 40), Math.Min(nClientHeight, oArea.Height - 80))
    End Sub

    Private Sub ctlTrade_OnLayoutPerformed() Handles ctlTrade.OnLayoutPerformed
        ' Layout events during Initialize are skipped; ShowUI fits the window once it is shown.
        If Not mbLoading Then FitTradePanel()
    End Sub

    Private Sub ctlTrade_OnExpandCollapse() Handles ctlTrade.OnExpand, ctlTrade.OnCollapse
        ' Expanding or collapsing changes the panel's height, so the window is refitted each time.
        FitTradePanel()
    End Sub

    Private Sub ctlTrade_OnSubmit() Handles ctlTrade.OnSubmit
        ' The panel's Submit goes the same way as the Submit button.
        SubmitPlan()
    End Sub

    Private Sub ctlTrade_OnCancel() Handles ctlTrade.OnCancel
        RaiseEvent OnSessionClosed()
    End Sub

    ''' <summary>Shows a changed plan (a loaded template side, an added stop) in the window.</summary>
    Public Sub UpdateTradePlan(ByVal oTradePlan As ITradePlan, ByVal bCopyLongPlan As Boolean, ByVal bNewPlan As Boolean, ByVal bSubmitted As Boolean)
        Dim bApplied As Boolean
        ' A Nothing plan changes nothing: the window keeps its plan and its display.
        If oTradePlan Is Nothing Then Exit Sub
        ' Only a new plan is overwritten, and only when the session already has a plan; otherwise
        ' the incoming plan is taken as it is.
        If bNewPlan AndAlso moTradePlan IsNot Nothing Then
            ' A template side takes the session's account, symbol and quantity.
            oTradePlan.AccountName = moTradePlan.AccountName
            oTradePlan.Symbol = moTradePlan.Symbol
            oTradePlan.Country = moTradePlan.Country
            oTradePlan.Exchange = moTradePlan.Exchange
            oTradePlan.SymbolType = moTradePlan.SymbolType
            oTradePlan.Periodicity = moTradePlan.Periodicity
            oTradePlan.Compression = moTradePlan.Compression
            oTradePlan.TPExchange = moTradePlan.TPExchange
            oTradePlan.InitialQuantity = moTradePlan.InitialQuantity
        End If
        ' The incoming object becomes the session's plan, and a later GetValues writes the typed
        ' quantity into this same object.
        moTradePlan = oTradePlan
        mbCopyLongPlan = bCopyLongPlan
        mbPlanSubmitted = bSubmitted
        If bNewPlan Then
            ' The template list names the plan's template, which is not loaded again.
            mbLoading = True
            cmbTemplates.SelectedIndex = cmbTemplates.Items.IndexOf(moTradePlan.TradePlanBase)
            mbLoading = False
            ' moTradePlan goes ByRef, so a handler may swap in another plan, which the two
            ' displays below then show.
            RaiseEvent OnPositionCheck(moDP, moTradePlan, bApplied)
        End If
        ' The plan viewer and the trade panel both show the plan at its current step.
        ctlPlanViewer.DisplayTradePlan(moTradePlan, moDP, COrderUtils.DefaultRoute, moTradePlan.CurrentStep, -1)
        ctlTrade.UpdateTradePlan(moTradePlan, moTradePlan.CurrentStep, 0)
    End Sub

    ''' <summary>The plan as it stands in the window, with the quantity typed in.</summary>
    Public Sub GetValues(ByRef oTradePlan As ITradePlan, ByRef bCopyLongPlan As Boolean)
        Dim fQuantity As Single
        ' The typed quantity is taken only when it parses as a Single above zero. Empty text,
        ' letters, 0 or -5 leave InitialQuantity unchanged.
        If moTradePlan IsNot Nothing AndAlso Single.TryParse(txtQuantity.Text, fQuantity) AndAlso fQuantity > 0 Then
            ' Written into the session's plan itself, so the change stays even if validation later
            ' fails.
            moTradePlan.InitialQuantity = fQuantity
        End If
        ' The caller gets the session's plan object itself, not a copy.
        oTradePlan = moTradePlan
        bCopyLongPlan = mbCopyLongPlan
    End Sub

    Public Sub SetSelections(ByVal nSelectedStep As Integer, ByVal nOptionItem As Integer)
        ' The plan viewer and the trade panel select the same step.
        ctlPlanViewer.SetSelectedStep(nSelectedStep)
        ctlTrade.SetSelections(nSelectedStep, nOptionItem, -1)
    End Sub

    Public Sub UpdatePosition(ByVal oPositionManager As IPositionManager)
        moPositionManager = oPositionManager
        ctlTrade.UpdatePosition(oPositionManager)
        ' Positions go to both the trade panel and the Trade Log summary.
        ctlTradeSummary.UpdatePosition(oPositionManager)
    End Sub

    Public Sub AddTemplate(ByVal oTemplate As ITradePlanTemplate)
        ' Names are kept unique; adding a name already listed does nothing.
        If Not cmbTemplates.Items.Contains(oTemplate.TemplateName) Then cmbTemplates.Items.Add(oTemplate.TemplateName)
    End Sub

    Public Sub RemoveTemplate(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget, ByVal sName As String)
        ' Only the name is used, and Items.Remove ignores a name that is not listed.
        cmbTemplates.Items.Remove(sName)
    End Sub

    Public Sub GetSymbolPC(ByRef sSymbol As String, ByRef sExchange As String, ByRef sCountry As String, ByRef nSymbolType As enuSymbolType, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short)
        ' Without a plan, the ByRef arguments keep the values the caller passed in.
        If moTradePlan Is Nothing Then Exit Sub
        sSymbol = moTradePlan.Symbol
        sExchange = moTradePlan.Exchange
        sCountry = moTradePlan.Country
        nSymbolType = moTradePlan.SymbolType
        nPeriodicity = moTradePlan.Periodicity
        nCompression = moTradePlan.Compression
    End Sub

    Public Function SymbolMatch(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
        If moTradePlan Is Nothing Then Return False
        ' String.Equals compares ordinally and case-sensitively, and two Nothing strings are
        ' equal.
        Return String.Equals(moTradePlan.Symbol, sSymbol) AndAlso String.Equals(moTradePlan.Country, sCountry) AndAlso _
               String.Equals(moTradePlan.Exchange, sExchange) AndAlso moTradePlan.SymbolType = nSymbolType
    End Function

    Public Function SymbolMatch(ByVal oDP As CNSDPBase) As Boolean
        If oDP Is Nothing Then Return False
        ' Compares the data's symbol, country, exchange and type with the plan's; Nothing data
        ' never matches.
        Return SymbolMatch(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
    End Function

    Public Function SymbolPCMatch(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
        If oRTData Is Nothing OrElse moTradePlan Is Nothing Then Return False
        ' Besides the symbol, periodicity and compression must both equal the plan's.
        Return SymbolMatch(oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType) AndAlso _
               moTradePlan.Periodicity = nPeriodicity AndAlso moTradePlan.Compression = nCompression
    End Function

    ''' <summary>The session's chart data; new data redraws the plan against it.</summary>
    Public Property DP() As CNSDPBase
        Get
            Return moDP
        End Get
        Set(ByVal value As CNSDPBase)
            moDP = value
            ' The trade panel always gets the new data. The plan viewer is redrawn only while the
            ' window is visible and has a plan; otherwise ShowUI draws it.
            ctlTrade.DP = value
            If moTradePlan IsNot Nothing AndAlso Me.Visible Then
                ctlPlanViewer.DisplayTradePlan(moTradePlan, moDP, COrderUtils.DefaultRoute, moTradePlan.CurrentStep, -1)
            End If
        End Set
    End Property

    Public ReadOnly Property PlanSubmitted() As Boolean
        Get
            Return mbPlanSubmitted
        End Get
    End Property

    Public ReadOnly Property CopyLongPlan() As Boolean
        Get
            Return mbCopyLongPlan
        End Get
    End Property

    Public ReadOnly Property IsLong() As Boolean
        Get
            Return optLong.Checked
        End Get
    End Property

    Public ReadOnly Property SymbolType() As enuSymbolType
        Get
            ' With no plan, Stock is reported.
            If moTradePlan Is Nothing Then Return enuSymbolType.Stock
            Return moTradePlan.SymbolType
        End Get
    End Property

    ''' <summary>Whether the Option Finder tab is the one shown.</summary>
    Public ReadOnly Property OnOptionFinder() As Boolean
        Get
            Return tabManager.SelectedTab Is tabOptionFinder
        End Get
    End Property

    ''' <summary>Ends the session: the window closes for good (Dispose), the manager keeps a fresh copy.</summary>
    Public Sub Shutdown()
        ' The trade panel and the summary get the brokerage settings store before the window
        ' closes, and it is disposed right after.
        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        ctlTrade.Terminate(oIni)
        ctlTradeSummary.Terminate(oIni)
        oIni.Dispose()
        ' Set before Close so that FormClosing lets this close through instead of cancelling it.
        mbShutdown = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub LoadSelectedTemplate()
        Dim bCopyLongPlan As Boolean = mbCopyLongPlan
        Dim dLastClose As Double
        ' Nothing is loaded while the window sets its own controls, or when no template is
        ' selected.
        If mbLoading OrElse cmbTemplates.SelectedItem Is Nothing Then Exit Sub
        ' Takes the last bar's close, for example Close(249) with 250 records; with no data it
        ' stays 0.
        If moDP IsNot Nothing AndAlso moDP.NumRec > 0 Then dLastClose = moDP.Close(moDP.NumRec - 1)
        ' The template is loaded on the side checked now; moOTUtility must already have been set
        ' by Initialize.
        RaiseEvent OnLoadTemplate(CStr(cmbTemplates.SelectedItem), moOTUtility.ProfileName, optLong.Checked, dLastClose, bCopyLongPlan)
    End Sub

    ''' <summary>
    ''' The chosen template in the template editor (whose Manage opens the template manager); what
    ''' is saved there reaches this window through the trade plan manager.
    ''' </summary>
    Private Sub cmdEditTemplate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditTemplate.Click
        Dim sError As String = String.Empty
        If cmbTemplates.SelectedItem Is Nothing OrElse moManager Is Nothing Then Exit Sub
        ' A failure without a message shows nothing.
        If Not moManager.EditTemplate(CStr(cmbTemplates.SelectedItem), False, sError) AndAlso sError.Length > 0 Then
            MsgBox(sError, MsgBoxStyle.Information, Me.Text)
        End If
    End Sub

    Private Sub cmbTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTemplates.SelectedIndexChanged
        LoadSelectedTemplate()
    End Sub

    Private Sub optLong_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optLong.CheckedChanged
        ' A change of side raises CheckedChanged on both buttons. Loading only for the button now
        ' checked gives one load per change.
        If optLong.Checked Then LoadSelectedTemplate()
    End Sub

    Private Sub optShort_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optShort.CheckedChanged
        ' The same rule as optLong_CheckedChanged, for the short side.
        If optShort.Checked Then LoadSelectedTemplate()
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSubmit.Click
        SubmitPlan()
    End Sub

    ''' <summary>Validates the plan through the manager; a valid plan is submitted and the window closes.</summary>
    Private Sub SubmitPlan()
        Dim nError As ITradePlan.enuValidationError
        Dim sError As String = String.Empty
        Dim oPlan As ITradePlan = Nothing
        ' GetValues puts the typed quantity into the plan and writes mbCopyLongPlan back to
        ' itself.
        GetValues(oPlan, mbCopyLongPlan)
        If oPlan Is Nothing Then Exit Sub
        RaiseEvent OnValidateTradePlan(oPlan, moOrderSupport, nError, sError)
        ' Either an error code or any message text counts as invalid, and the window stays open
        ' with the plan as it is.
        If nError <> ITradePlan.enuValidationError.enuNone OrElse Not String.IsNullOrEmpty(sError) Then
            MsgBox(sError, MsgBoxStyle.Information, TL("Trade Plan Validation"))
            Exit Sub
        End If
        ' Set before the events, so OnSubmitPlan handlers already read PlanSubmitted as True.
        mbPlanSubmitted = True
        RaiseEvent OnSubmitPlan()
        ' Submitting ends the session, as Close does.
        RaiseEvent OnSessionClosed()
    End Sub

    Private Sub cmdQuickTrade_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdQuickTrade.Click
        ' The Quick Trade view is requested for this window's chart data.
        RaiseEvent OnViewQuickTrade(moDP)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        RaiseEvent OnSessionClosed()
    End Sub

    ''' <summary>Closing the window ends the session; during Shutdown it just closes.</summary>
    Private Sub frmTradeManager_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user is turned into OnSessionClosed. Other close reasons, and
        ' Shutdown's own Close, close the window normally.
        If Not mbShutdown AndAlso e.CloseReason = CloseReason.UserClosing Then
            ' The window stays open, and ending the session is left to the OnSessionClosed
            ' handler.
            e.Cancel = True
            RaiseEvent OnSessionClosed()
        End If
    End Sub

End Class
