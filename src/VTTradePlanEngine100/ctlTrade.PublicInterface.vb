' Holds the public entry points of the trade control and the routines behind its condition editor.
' Changes to a trade plan arrive through UpdateTradePlan, UpdateCondition, UpdateOrder and
' UpdatePosition. Each one is routed to whichever child views show the step, condition or order
' concerned: the current-step and next-step condition panels, the orders panel, the quick order
' editor and the positions panel. The plan, the position snapshot, moDP and the indicator library
' are shared fields that all of these routines read. UpdateTradePlan and the DP property set them,
' so both must run before the update routines. The stop combo lists entries from mcolShownStops,
' and SetCondition writes the chosen stop back into the plan condition recorded in
' fraCondition.Tag.
Imports DravoNo
Imports EvveRen
Imports VTUtility100

Partial Public Class ctlTrade
    Inherits DravoNo.ctlBase

#Region " Entities "

#End Region

#Region " Controls "

#End Region

#Region " Interfaces "

    ''' <summary>
    ''' Saves the seven quick-stop boxes to the INI, then shuts down the positions panel. An
    ''' exception is caught only when the native-exception filter accepts it; it is then logged and
    ''' not rethrown, so the caller carries on.
    ''' </summary>
    Public Sub Terminate(ByVal oIni As CIni)

        Dim sNative As String = String.Empty
        Try

            ' Each key is "<stop name>_<item>", with the percent item used here and the points
            ' item used for the price stops below. The typed text is stored when it parses as a
            ' Single, otherwise "0", so "12.5" is saved as "12.5" and "" or "abc" as "0".
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Fixed Loss Stop", INI_ITEM_PERCENT), TIIf(Single.TryParse(Me.txtQuickPercentFixedLoss.Text, New Single), Me.txtQuickPercentFixedLoss.Text, "0"))
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Fixed Profit Stop", INI_ITEM_PERCENT), TIIf(Single.TryParse(Me.txtQuickPercentFixedProfit.Text, New Single), Me.txtQuickPercentFixedProfit.Text, "0"))
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Simple Trailing Profit Stop", INI_ITEM_PERCENT), TIIf(Single.TryParse(Me.txtQuickPercentTrailingProfit.Text, New Single), Me.txtQuickPercentTrailingProfit.Text, "0"))
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Above Price Stop", INI_ITEM_POINTS), TIIf(Single.TryParse(Me.txtQuickPointsFixedAbove.Text, New Single), Me.txtQuickPointsFixedAbove.Text, "0"))
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Below Price Stop", INI_ITEM_POINTS), TIIf(Single.TryParse(Me.txtQuickPointsFixedBelow.Text, New Single), Me.txtQuickPointsFixedBelow.Text, "0"))
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Up Trailing Stop", INI_ITEM_POINTS), TIIf(Single.TryParse(Me.txtQuickPointsUpTrailing.Text, New Single), Me.txtQuickPointsUpTrailing.Text, "0"))
            oIni.SaveData(INI_SECTION_QUICK_STOPS, String.Format("{0}_{1}", "Down Trailing Stop", INI_ITEM_POINTS), TIIf(Single.TryParse(Me.txtQuickPointsDownTrailing.Text, New Single), Me.txtQuickPointsDownTrailing.Text, "0"))

            ' Runs only after all seven values are written, so the settings are kept even if this
            ' call fails.
            Me.ctlTradePositions.Terminate()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            ' The log entry joins the managed stack trace with whatever native details the filter
            ' wrote into sNative.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Adds an order by calling the orders panel's add-order handler directly, with event args
    ''' built from the step and condition and -1 as the third value.
    ''' </summary>
    Public Sub AddOrder(ByVal nStep As Integer, ByVal nCondition As Integer)

        Dim sNative As String = String.Empty
        Try
            Me.ctlTradeOrders_OnAddOrder(Me.ctlTradeOrders, New ctlTradeOrders.CEventArgs(nStep, nCondition, -1))
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Records the expanded state, which ActualHeight and ActualWidth read later. The button image
    ''' shows the action a click would take, so an expanded view shows the Collapse image.
    ''' </summary>
    Public Sub SetExpandCollapse(ByVal bExpand As Boolean)

        Dim sNative As String = String.Empty
        Try
            Me.mbIsExpanded = bExpand
            If (Me.mbIsExpanded = True) Then
                Me.cmdExpandCollapse.BackgroundImage = My.Resources.Collapse
                Me.ttMain.SetToolTip(Me.cmdExpandCollapse, TL("Collapse the view to show less information."))
            Else
                Me.cmdExpandCollapse.BackgroundImage = My.Resources.Expand
                Me.ttMain.SetToolTip(Me.cmdExpandCollapse, TL("Expand the view to show more information."))
            End If
            ' Runs after either image is assigned, so the transparency is applied to whichever
            ' image is now on the button.
            CFormUtils.MakeTransparent(Me.cmdExpandCollapse, Drawing.ColorTranslator.FromWin32(&HFFFFFF))

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Brings the display of one plan condition back in line with the plan: the stop combo when
    ''' that condition is open in the editor, then the panel row and its point-offset orders.
    ''' </summary>
    Public Sub UpdateCondition(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer)

        Dim sNative As String = String.Empty
        Try

            ' The step and condition indexes must exist in the plan; an out-of-range index throws
            ' and falls to the filtered catch.
            Dim oCondition As ITradeCondition = Me.moTradePlan.Steps(nStepIndex).Conditions(nConditionIndex)

            Dim oTag As CTag
            ' The editor frame's tag records which step and condition it is editing, so the combo
            ' is synced only when that is the condition being updated.
            If (Me.fraCondition.Tag Is Nothing = False) Then
                oTag = CType(Me.fraCondition.Tag, CTag)
                If (oTag.StepIndex = nStepIndex) AndAlso (oTag.ConditionIndex = nConditionIndex) Then
                    Dim sName As String
                    ' Maps the condition type to the same names that InitConditions put in the
                    ' combo; unknown types show as "No Condition".
                    Select Case oCondition.VirtualType
                        Case ITradeCondition.enuVirtualType.NoVirtual
                            sName = "No Condition"
                        Case ITradeCondition.enuVirtualType.OmniScript
                            sName = "OmniScript"
                        Case ITradeCondition.enuVirtualType.Stop
                            sName = oCondition.StopInfo.sName
                        Case Else
                            sName = "No Condition"
                    End Select
                    ' A case-insensitive comparison skips the assignment when the value already
                    ' matches, because setting SelectedValue with the handler attached can raise
                    ' SelectedIndexChanged again.
                    If (StrComp(CStr(Me.cmbStops.SelectedValue), sName, CompareMethod.Text) <> 0) Then
                        Me.cmbStops.SelectedValue = sName
                    End If
                End If
            End If

            ' Only the current and next steps are on screen, so for any other step this reference
            ' stays Nothing and only the combo sync above happens.
            Dim oConditions As ctlTradeConditions = Nothing
            If (nStepIndex = Me.ctlCurrentConditions.Step) Then
                oConditions = Me.ctlCurrentConditions
            ElseIf (nStepIndex = Me.ctlNextConditions.Step) Then
                oConditions = Me.ctlNextConditions
            End If

            If (oConditions Is Nothing = False) Then
                oConditions.UpdateCondition(Me.moTradePlan, Me.maoPositions, Me.moDP, Me.moIndicatorLib, nConditionIndex)
                ' Orders whose stop or limit offset is in points are refreshed after the
                ' condition. An order that is both a stop and a limit with both offsets in points
                ' is updated twice.
                For nTPOrderIndex As Integer = 0 To oCondition.Orders.Count - 1
                    Dim oTPOrder As ITradePlanOrder = oCondition.Orders(nTPOrderIndex)
                    If (COrderUtils.IsStopOrder(oTPOrder.OrderType) = True) AndAlso (oTPOrder.StopOffsetUnit = IOrder.enuOffsetUnit.UnitPoint) Then
                        oConditions.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nConditionIndex, nTPOrderIndex)
                    End If
                    If (COrderUtils.IsLimitOrder(oTPOrder.OrderType) = True) AndAlso (oTPOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.UnitPoint) Then
                        oConditions.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nConditionIndex, nTPOrderIndex)
                    End If
                Next
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Sends one order change to every view that shows it: the quick editor when it holds exactly
    ''' this order, the panel for the step, and the orders panel when it lists this step and
    ''' condition.
    ''' </summary>
    Public Sub UpdateOrder(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nTPOrderIndex As Integer)

        Dim sNative As String = String.Empty
        Try

            If (Me.ctlOrderQuick.Step = nStepIndex) AndAlso (Me.ctlOrderQuick.Condition = nConditionIndex) AndAlso (Me.ctlOrderQuick.Order = nTPOrderIndex) Then
                ' After the check above, the quick editor's own indexes equal the arguments, so it
                ' reloads the same order.
                Me.ctlOrderQuick.SetOrder(Me.moTradePlan, Me.moSymbol, Me.moDP, Me.mnAdvisor, Me.ctlOrderQuick.Step, Me.ctlOrderQuick.Condition, Me.ctlOrderQuick.Order)
            End If

            If (nStepIndex = Me.ctlCurrentConditions.Step) Then
                Me.ctlCurrentConditions.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nConditionIndex, nTPOrderIndex)
            ElseIf (nStepIndex = Me.ctlNextConditions.Step) Then
                Me.ctlNextConditions.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nConditionIndex, nTPOrderIndex)
            End If

            If (nStepIndex = Me.ctlTradeOrders.Step) AndAlso (nConditionIndex = Me.ctlTradeOrders.Condition) Then
                Me.ctlTradeOrders.UpdateOrder(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, nTPOrderIndex)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Applies a position manager's data only when it belongs to the selected account; the names
    ''' are compared case-insensitively, and nothing happens while no account is selected.
    ''' </summary>
    Public Sub UpdatePosition(ByVal oPositionManager As IPositionManager)

        Dim sNative As String = String.Empty
        Try

            If (Me.cmbAccounts.SelectedItem Is Nothing = True) Then
                Exit Sub
            End If
            If (String.Compare(oPositionManager.AccountName, Me.cmbAccounts.SelectedItem.ToString, True) <> 0) Then
                Exit Sub
            End If

            ' With no rows yet the full display is built; after that, existing rows are updated in
            ' place.
            If (Me.ctlTradePositions.NumPositions <= 0) Then
                Me.ctlTradePositions.DisplayPositions(oPositionManager)
            Else
                Me.ctlTradePositions.UpdatePosition(oPositionManager)
            End If

            ' The positions table can change size, so the layout is recomputed after each update.
            Me.AdjustLayout()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the plan, rebuilds the position snapshot and redraws both condition panels, then
    ''' restores a selection. moDP must already be set through DP, because the snapshot and displays
    ''' read it.
    ''' </summary>
    Public Sub UpdateTradePlan(ByVal oTradePlan As ITradePlan, ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer)

        Dim sNative As String = String.Empty
        Try

            Me.moTradePlan = oTradePlan

            Me.maoPositions = CTradePlanUtils.GetPositionInfo(Me.moTradePlan, Me.moDP).ToArray


            Me.cmbAccounts.SelectedItem = Me.moTradePlan.AccountName
            ' The account can be changed only until the plan has started.
            Me.cmbAccounts.Enabled = (oTradePlan.Started = False)

            ' Both panel step numbers are set to -1 before the redisplay, so the selection branch
            ' below compares against the steps that DisplayConditions leaves in place.
            Me.ctlCurrentConditions.Step = -1
            Me.ctlNextConditions.Step = -1

            'Display the current conditions
            Me.ctlCurrentConditions.DisplayConditions(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, Me.moTradePlan.CurrentStep)

            'Display the next conditions
            Me.ctlNextConditions.DisplayConditions(Me.moTradePlan, Me.maoPositions, Me.moSymbol, Me.moDP, Me.moIndicatorLib, Me.moTradePlan.CurrentStep + 1)

            ' Selects the requested condition with no order (-1) in the panel that shows its step.
            ' For example, with CurrentStep 2 a request for step 3 selects in the next panel,
            ' while step 5 falls back to condition 0, order 0 of the current panel.
            If (Me.ctlCurrentConditions.Step = nStepIndex) Then
                Me.ctlCurrentConditions.SetSelections(nConditionIndex, -1)
            ElseIf (Me.ctlNextConditions.Step = nStepIndex) Then
                Me.ctlNextConditions.SetSelections(nConditionIndex, -1)
            Else
                Me.ctlCurrentConditions.SetSelections(0, 0)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try

    End Sub

    ''' <summary>
    ''' Reads from the current panel unless it is in inactive mode, in which case the next panel is
    ''' read. There is no handler here, so errors reach the caller.
    ''' </summary>
    Friend Sub GetSelections(ByRef nStepIndex As Integer, ByRef nConditionIndex As Integer, ByRef nOrderIndex As Integer)

        If (Me.ctlCurrentConditions.InactiveMode = False) Then
            Me.ctlCurrentConditions.GetSelections(nStepIndex, nConditionIndex, nOrderIndex)
        Else
            Me.ctlNextConditions.GetSelections(nStepIndex, nConditionIndex, nOrderIndex)
        End If

    End Sub

    ''' <summary>
    ''' When neither panel shows the step nothing is selected, but the layout is still adjusted.
    ''' </summary>
    Friend Sub SetSelections(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer)

        If (Me.ctlCurrentConditions.Step = nStepIndex) Then
            Me.ctlCurrentConditions.SetSelections(nConditionIndex, nOrderIndex)
        ElseIf (Me.ctlNextConditions.Step = nStepIndex) Then
            Me.ctlNextConditions.SetSelections(nConditionIndex, nOrderIndex)
        End If

        Me.AdjustLayout()
    End Sub

    ''' <summary>
    ''' When expanded, the height ends at the bottom of the next-conditions panel; when collapsed,
    ''' it ends at the bottom of the expand button. If an exception is caught, the function ends
    ''' without a Return and yields 0.
    ''' </summary>
    Public Function ActualHeight() As Integer

        Dim sNative As String = String.Empty
        Try
            If (Me.mbIsExpanded = True) Then
                Return Me.ctlNextConditions.Top + Me.ctlNextConditions.ActualHeight
            Else
                Return Me.cmdExpandCollapse.Top + Me.cmdExpandCollapse.Height
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try
    End Function

    ''' <summary>
    ''' Takes the largest of the current width minus one and each table's preferred width plus 10.
    ''' The condition tables count only when expanded. Example: Width 300 and a positions table
    ''' wanting 350 give 360. Like ActualHeight, it yields 0 after a caught exception.
    ''' </summary>
    Public Function ActualWidth() As Integer

        Dim sNative As String = String.Empty
        Try
            Dim nMaxWidth As Integer = Me.Width - 1
            nMaxWidth = Math.Max(nMaxWidth, Me.ctlTradePositions.tlpPositions.PreferredSize.Width + 10)
            nMaxWidth = Math.Max(nMaxWidth, Me.ctlTradeOrders.tlpOrders.PreferredSize.Width + 10)

            If (Me.mbIsExpanded = True) Then
                nMaxWidth = Math.Max(nMaxWidth, Me.ctlCurrentConditions.tlpConditions.PreferredSize.Width + 10)
                nMaxWidth = Math.Max(nMaxWidth, Me.ctlNextConditions.tlpConditions.PreferredSize.Width + 10)
            End If

            ' Adds room the symbol text needs beyond its label; with mnSymbolWidth 120 and a
            ' 100-wide label, 20 is added.
            nMaxWidth += TIIf(Me.mnSymbolWidth > Me.lblSymbol.Width, Me.mnSymbolWidth - Me.lblSymbol.Width, 0)
            ' Never returns less than mnMinWidth.
            nMaxWidth = Math.Max(nMaxWidth, Me.mnMinWidth)

            Return nMaxWidth

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

        End Try
    End Function

#End Region

#Region " Invalid Interfaces "

    ''' <summary>
    ''' Stores the data provider that the update routines read and passes it on to the quick order
    ''' editor.
    ''' </summary>
    Public WriteOnly Property DP() As CNSDPBase
        Set(ByVal value As CNSDPBase)

            Dim sNative As String = String.Empty
            Try

                Me.moDP = value

                Me.ctlOrderQuick.DP = Me.moDP

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

            End Try

        End Set
    End Property

#End Region

#Region " Routines "

    ''' <summary>
    ''' Builds the stop combo list: every entry of mcolStops except "Reversing Signals", kept only
    ''' when the "Show" flag in INI section "Virtuals_&lt;name&gt;" is true (the default), followed
    ''' by the two standard entries. The selection handler is detached throughout and reattached in
    ''' Finally, even on failure.
    ''' </summary>
    Private Sub InitConditions(ByVal oIni As CIni)

        RemoveHandler Me.cmbStops.SelectedIndexChanged, AddressOf Me.cmbStops_SelectedIndexChanged
        Try

            'Add the brokerage virtual stops to the others
            For Each sBrokerStop As String In Me.mcolStops.Keys
                'Exclude the reversing signal stops
                If (StrComp(sBrokerStop, "Reversing Signals", CompareMethod.Text) = 0) Then
                    Continue For
                End If

                Dim bShow As Boolean = oIni.LoadData(String.Format("{0}_{1}", "Virtuals", sBrokerStop), "Show", True)
                If (bShow = True) Then
                    Dim oStopInfo As New CStopInfo(sBrokerStop, CStr(Me.mcolStops.Item(sBrokerStop)))
                    Me.mcolShownStops.Add(sBrokerStop, oStopInfo)
                End If

            Next

            'Add required standard stops
            Dim oStdStopInfo As CStopInfo
            oStdStopInfo = New CStopInfo("No Condition", "")
            Me.mcolShownStops.Add("No Condition", oStdStopInfo)
            oStdStopInfo = New CStopInfo("OmniScript", "")
            Me.mcolShownStops.Add("OmniScript", oStdStopInfo)

            ' ToList binds a copy, so later additions to mcolShownStops appear only after
            ' rebinding, as EnsureConditionSelection does.
            Me.cmbStops.DataSource = Me.mcolShownStops.Values.ToList
            Me.cmbStops.DisplayMember = "Name"
            Me.cmbStops.ValueMember = "Name"

            ' Starts with nothing selected.
            Me.cmbStops.SelectedIndex = -1

        Finally
            AddHandler Me.cmbStops.SelectedIndexChanged, AddressOf Me.cmbStops_SelectedIndexChanged
        End Try
    End Sub

    ''' <summary>
    ''' Selects a condition by name. A stop that exists in mcolStops but was hidden through the INI
    ''' is first added and the combo rebound with the handler detached. The final selection runs
    ''' with the handler attached, and it is attempted even when the name is in neither collection.
    ''' </summary>
    Private Sub EnsureConditionSelection(ByVal sCondition As String)

        If (Me.mcolShownStops.ContainsKey(sCondition) = False) Then
            If (Me.mcolStops.ContainsKey(sCondition) = True) Then
                Me.mcolShownStops.Add(sCondition, New CStopInfo(sCondition, CStr(Me.mcolStops.Item(sCondition))))
                RemoveHandler Me.cmbStops.SelectedIndexChanged, AddressOf Me.cmbStops_SelectedIndexChanged
                Try
                    Me.cmbStops.DataSource = Me.mcolShownStops.Values.ToList
                Finally
                    AddHandler Me.cmbStops.SelectedIndexChanged, AddressOf Me.cmbStops_SelectedIndexChanged
                End Try
            End If
        End If
        Me.cmbStops.SelectedValue = sCondition

    End Sub

    ''' <summary>
    ''' Applies the chosen combo entry to the condition being edited, whose indexes come from the
    ''' CTag in fraCondition.Tag. "No Condition" and "OmniScript" clear the stop; any other entry
    ''' installs a stop created from its ProgID.
    ''' </summary>
    Private Sub SetCondition(ByVal oStopInfo As CStopInfo)

        RemoveHandler Me.chkBrokerStop.CheckedChanged, AddressOf Me.chkBrokerStop_CheckedChanged
        Try
            Me.chkBrokerStop.Enabled = False

            Dim oTag As CTag = CType(Me.fraCondition.Tag, CTag)

            Dim oTradeStep As ITradeStep = Me.moTradePlan.Steps(oTag.StepIndex)
            Dim oCondition As ITradeCondition = oTradeStep.Conditions(oTag.ConditionIndex)
            If (StrComp(oStopInfo.Name, "No Condition", CompareMethod.Text) = 0) Then
                oCondition.Stop = Nothing
                oCondition.VirtualType = ITradeCondition.enuVirtualType.NoVirtual
            ElseIf (StrComp(oStopInfo.Name, "OmniScript", CompareMethod.Text) = 0) Then
                oCondition.VirtualType = ITradeCondition.enuVirtualType.OmniScript
                oCondition.Stop = Nothing
            Else

                Dim oStop As CStopBase = Me.moOTUtility.CreateStop(oStopInfo.ProgID)
                ' Runs only when the new stop and the existing one are both price-based. It
                ' computes the new stop's current level from the step's start record to the last
                ' record, then derives the stop's parameter and threshold back from that price, in
                ' currency units.
                If (oStop Is Nothing = False) AndAlso (oStop.PriceBased = True) AndAlso (oCondition.Stop Is Nothing = False) AndAlso (oCondition.Stop.PriceBased) Then
                    Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(Me.moDP)
                    Dim nStepRec As Integer = CTradePlanUtils.GetStepStartRec(oTradeStep, Me.moDP)
                    Dim dLevel As Double = Me.moTradePlan.GetRecentOrderLevel(Me.moTradePlan.UnderlyerLegID, Me.moDP, nLastRec)
                    ' Starts from a default exit record whose exit bar is the last record;
                    ' CalculateExit supplies the levels read below.
                    Dim oExit As INSStops.TypeExitInfo = Nothing
                    oExit.nExitBar = nLastRec

                    Dim bIsLong As Boolean
                    ' With an underlyer leg, the side is long when the expected quantity at this
                    ' step is zero or more; otherwise the plan's LongSide decides.
                    If (Me.moTradePlan.UnderlyerLegID >= 0) Then
                        bIsLong = (Me.moTradePlan.GetExpectedLegQuantity(Me.moTradePlan.UnderlyerLegID, oTag.StepIndex) >= 0)
                    Else
                        bIsLong = Me.moTradePlan.LongSide
                    End If

                    oStop.CalculateExit(bIsLong, Me.moDP, Me.moIndicatorLib, nStepRec, CSng(dLevel), True, Nothing, Nothing, Me.maoPositions, oExit)

                    Dim fStopVal As Single
                    ' Stop-loss types take the loss level and the rest take the profit level,
                    ' rounded to the tick size.
                    If (oStop.StopLossType = True) Then
                        fStopVal = CSng(COrderUtils.RoundPrice(oExit.fCurrentLossLevel, Me.moDP.TickSize))
                    Else
                        fStopVal = CSng(COrderUtils.RoundPrice(oExit.fCurrentProfitLevel, Me.moDP.TickSize))
                    End If
                    ' A level of zero or less leaves the new stop's parameters as created.
                    If (fStopVal > 0) Then
                        If (oTag.StepIndex = 0) Then
                            oStop.EntryCalcOption = INSStops.enuEntryCalcOptions.UseSpecifiedStopPrice
                        Else
                            oStop.EntryCalcOption = INSStops.enuEntryCalcOptions.CalculateAtTradeStepOpen
                        End If
                        oStop.Unit = enuPriceUnit.UnitCurrency
                        oStop.CalculateParam(CSng(dLevel), fStopVal, Me.moDP, Me.moIndicatorLib, nStepRec, nLastRec, bIsLong, Me.maoPositions)
                        oStop.CalculateThreshold(CSng(dLevel), oExit.fThreshold, Me.moDP, Me.moIndicatorLib, nStepRec, nLastRec, bIsLong, Me.maoPositions)
                    End If
                End If

                If (oStop Is Nothing = False) Then
                    ' The new stop, including any parameters computed above, replaces the
                    ' condition's stop only when there is no stop, the names differ
                    ' case-insensitively, or the parameter count differs from the recorded
                    ' StopInfo. Otherwise the existing stop object is kept.
                    If (oCondition.Stop Is Nothing) OrElse (StrComp(CType(oCondition.Stop, CPlottableBase).Name, CType(oStop, CPlottableBase).Name, CompareMethod.Text) <> 0) OrElse (CType(oStop, CPlottableBase).NumParameters <> oCondition.StopInfo.nNumParams) Then
                        If (oTag.StepIndex = 0) Then
                            oStop.EntryCalcOption = INSStops.enuEntryCalcOptions.UseSpecifiedStopPrice
                        Else
                            oStop.EntryCalcOption = INSStops.enuEntryCalcOptions.CalculateAtTradeStepOpen
                        End If
                        oStop.Unit = enuPriceUnit.UnitCurrency
                        oCondition.Stop = oStop
                    End If
                    oCondition.VirtualType = ITradeCondition.enuVirtualType.Stop
                    Me.chkBrokerStop.Enabled = (oCondition.Satisfied = False) AndAlso CType(oStop, CPlottableBase).Compiled AndAlso (oStop.PriceBased = True) AndAlso (Me.moTradePlan.UnderlyerLegID >= 0)
                End If
            End If

            ' A condition with no virtual becomes Loose, and every other type becomes Default.
            If (oCondition.VirtualType = ITradeCondition.enuVirtualType.NoVirtual) Then
                oCondition.ConditionType = ITradeCondition.enuConditionType.Loose
            Else
                oCondition.ConditionType = ITradeCondition.enuConditionType.Default
            End If

            Me.cmdEditCondition.Enabled = Not (StrComp(oStopInfo.Name, "No Condition", CompareMethod.Text) = 0)
            Me.InitQuickStops()

            ' Set while the handler is detached, so reflecting an existing dependent does not
            ' raise CheckedChanged.
            Me.chkBrokerStop.Checked = (COrderUtils.HasVirtualDependent(oCondition) = True)


            If (oTag.StepIndex = Me.ctlCurrentConditions.Step) Then
                Me.ctlCurrentConditions.UpdateCondition(Me.moTradePlan, Me.maoPositions, Me.moDP, Me.moIndicatorLib, oTag.ConditionIndex)
            ElseIf (oTag.StepIndex = Me.ctlNextConditions.Step) Then
                Me.ctlNextConditions.UpdateCondition(Me.moTradePlan, Me.maoPositions, Me.moDP, Me.moIndicatorLib, oTag.ConditionIndex)
            End If

        Finally
            AddHandler Me.chkBrokerStop.CheckedChanged, AddressOf Me.chkBrokerStop_CheckedChanged
        End Try

        ' Runs after the handler is reattached and outside the Try, and only while the control is
        ' visible.
        If (Me.Visible = True) Then
            With Me.moDP
                Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With
        End If

    End Sub

    ''' <summary>
    ''' The step and condition indexes are not used; the whole chart for the symbol is refreshed.
    ''' </summary>
    Private Sub ConditionUpdated(ByVal nStep As Integer, ByVal nCondition As Integer)

        With Me.moDP
            Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
        End With

    End Sub

    ''' <summary>
    ''' Appends the supported account names, sorted with the default string comparer, to the combo's
    ''' existing items without clearing them; with zero accounts nothing is added.
    ''' </summary>
    Private Sub InitAccounts(ByVal oOrderSupport As IOrderSupport)

        Dim colAccounts As New List(Of String)
        If (oOrderSupport.NumSupportedAccounts > 0) Then
            For nAccount As Integer = 0 To oOrderSupport.NumSupportedAccounts - 1
                Dim sAccount As String = oOrderSupport.GetAccountName(nAccount)
                colAccounts.Add(sAccount)
            Next
        End If

        colAccounts.Sort()
        Me.cmbAccounts.Items.AddRange(colAccounts.ToArray)

    End Sub

#End Region

End Class
