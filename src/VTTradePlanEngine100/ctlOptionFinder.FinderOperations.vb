' Builds and drives an option-finder control: it searches trade plan templates against the current
' symbol's option data, ranks the results in grids and turns the chosen result or the held
' positions into a trade plan. Initialize must run first: it stores the data provider, graph, plan
' manager and trade plan in fields that every other method reads, loads saved settings and sets up
' the grids, tabs and option chain. RunFinder passes the templates marked for testing, the graph's
' target points and trade-size values to COptionFinder, then loads, ranks and selects the results.
' GetPlan and GetProfitLossStats both read mcolAllPositions and moSettings to build a plan or
' report profit and loss figures. Most public methods log any exception that FilterNativeException
' accepts and do not rethrow it.
Imports DravoNo
Imports EvveRen
Imports VTUtility100
Imports VTGraphs100

Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase


#Region " Variables "

#End Region

#Region " Controls "

#End Region

	''' =======================================================================
	''' <summary>
	''' Initialize
	''' </summary>
	''' =======================================================================
	Friend Sub Initialize(ByVal oTradePlanManager As ITradePlanManager, _
                             ByVal oOTUtility As IOTUtility, _
                             ByVal oDP As CNSDPBase, _
                             ByVal oGraph As IOTGraph, _
                             ByVal sSelectedPlan As String, _
                             ByVal fInitialQuantity As Single, _
                             ByVal oTradePlan As ITradePlan, _
							 ByVal oOrderSupport As IOrderSupport)
		' Two INI stores are read: the brokerage database one feeds the grid layouts, UI settings
		' and finder settings, while the profile one supplies the option trade-size parameters.
		Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
		Dim oIniOT As New CIni(CDBUtils.ProfileDBPath(oOTUtility.ProfileName), CDBUtils.INITableName)


		Dim nLastRec As Integer
		Dim nObjective As IOptionSearchSettings.enuOptionSearchObjective

		' mbInit stays True for the whole setup and is cleared in the Finally block, so it is
		' reset even when a step throws.
		mbInit = True
		Try
			' The data tables are built before the grids that show them.
			InitPlanData()
			InitPositionsData()
			InitPricesData()

			InitPlanGrid(oIni)
			InitPositionsGrid(oIni)
			InitPriceGrid(oIni)

			'Populate rank by choices
			For nObjective = 0 To CInt(IOptionSearchSettings.enuOptionSearchObjective.enuZeroToneGain1_6)
				' Items are added in enum order starting at 0, so a combo index equals the
				' matching objective value.
				cmbRankBy.Items.Add(COptionFinder.RankByToShortString(CType(nObjective, IOptionSearchSettings.enuOptionSearchObjective)))
			Next

			' The initial quantity is never below 100.
			If fInitialQuantity < 100 Then fInitialQuantity = 100

			moTradePlanManager = oTradePlanManager
			moOTUtility = oOTUtility

			moOrderSupport = oOrderSupport

			moDP = CType(oDP, COTDPBase)
			moGraph = oGraph
			moTradePlan = oTradePlan
			' Rounds to a whole number of hundreds: 340 gives 3.4, CInt makes 3, and dividing by
			' 0.01 gives 300.
			mfInitialQuantity = Fix(CInt(fInitialQuantity * CSng(0.01)) / CSng(0.01))

			' Only templates that target trade plans are loaded; RunFinder later picks from this
			' list.
			mlistTemplates = moTradePlanManager.Templates(ITradePlanTemplate.enuTemplateTarget.enuTradePlan)

			'Settings object for CdtbPricingSlider
			moSettings = New COptionFinderSettings

			moPlansSort = New CCustomSort
			moPositionsSort = New CCustomSort


			' The trade-size helper is built from the last bar's date and close of the data
			' provider and is tied to the default broker account below.
			moTradeSize = New CTradeSize(moDP.GetSymbolObject, moDP.Date(moDP.NumRec - 1), moDP.Close(moDP.NumRec - 1), 0, oOrderSupport, moOTUtility.ProfileName, True)
			moTradeSize.UpdateAccount(goBrokerManager.DefaultBroker.DefaultAccount.AccountName)
			' The parameters loaded here decide, in RunFinder, whether a fixed size, fixed amount
			' or percent of equity is passed to the finder.
			mtTradeSizeParams = moTradeSize.LoadParameters(oIniOT, "OptionAllocationControl", moDP)

			If mfInitialQuantity < 100 Then mfInitialQuantity = 100

			'LoadSettings
			moSettings.Load(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

			' The templates fill the plan grid before the saved UI settings are applied and before
			' SelectTemplate runs.
			LoadTemplates(mlistTemplates)
			LoadUISettings(oIni)
			oIni.Dispose()
			oIniOT.Dispose()

			'and reset the parameters as the code above will reset the parameters if 
			'the date changes (i.e. multiplier has to be for now and no other)
			Dim oCalc As CCalculationsBase = moDP.GetDPCalculation(enuDPCalculationType.enuVolatility, enuTerm.enuNone, Nothing)
			' Parameter 0 of the volatility calculation and the IV multiplier are both set to 0
			' after the settings load, so neither keeps a loaded value.
			oCalc.ParameterValue(0) = 0							'EMA
			moSettings.IVMultiplier = 0

			' The filter checkbox mirrors the loaded settings value.
			chkApplyFilters.Checked = moSettings.ApplyFilters

			SelectTemplate(sSelectedPlan, False) 'This also updates all TradePlan related info

			ctlVolatilitySlider.Initialize(moDP, moOTUtility)

			' The loss level is updated after the template is selected, since it depends on the
			' plan info set there.
			UpdateLossLevel(True)


			'Whether or not this plan is open, the positions control will maintain a list
			' of the active positions/contracts.  Adding or deleting contracts from this
			'list changes the control to represent an adjustment to the existing plan.
			If moTradePlan.Started Then
				' Every position of a started plan is marked Open. mnNumOpenPositions records how
				' many there are, and GetPlan starts reading new legs after that many rows.
				mcolAllPositions = CTradePlanUtils.GetPositionInfo(moTradePlan, moDP)
				mnNumOpenPositions = mcolAllPositions.Count
				For nLastRec = 0 To mnNumOpenPositions - 1
					mcolAllPositions(nLastRec).Open = True
				Next
				' mbOpenPositions is True here because this block only runs for a started plan.
				mbOpenPositions = oTradePlan.Started
				'remove the custom strategy tab
				tabOptionAreas.TabPages.RemoveAt(0)
				' The chain's selection handler is called with no contract after the tab removal.
				ctlOptionChain_SelectedContract(Nothing)
			End If

			'' option chain
			ctlOptionChain.Initialize(oDP, oDP.NumRec - 1, Nothing, mcolAllPositions)
			' LastUpdated is shown as stored, while the quote time on the next label is converted
			' from US Eastern to local time.
			lblChainLastUpdated.Text = oDP.OptionData.LastUpdated.ToString
			' The quote time is read as US Eastern time and shown in local time.
			lblChainLastChange.Text = TimeZoneInfo.ConvertTime(oDP.OptionData.MostRecentQuoteTime, EasternTimeZone(), TimeZoneInfo.Local).ToString

			'' volatility 
			If Not goSecurity.AuthorizedOptionsModule2 Then
				'hide the initial target and margin calculator for the 1st option module license
				fraInitialTarget.Visible = False
				' Without the second options license both the initial target frame and the margin
				' calculator button are hidden.
				cmdMarginCalculator.Visible = False
			End If

			' Tab indexes shift when the first tab was removed for a started plan, so the
			' volatility tab sits at index 1 in that case and at index 2 otherwise. The Count
			' checks keep RemoveAt within range.
			If goSecurity.AuthorizedOptionsModule3 Then
				InitVolatilityViewer()
			ElseIf moTradePlan.Started AndAlso tabOptionAreas.TabPages.Count > 1 Then
				'remove the volality tab
				tabOptionAreas.TabPages.RemoveAt(1)
			ElseIf Not moTradePlan.Started AndAlso tabOptionAreas.TabPages.Count > 2 Then
				'remove the volality tab
				tabOptionAreas.TabPages.RemoveAt(2)
			End If

			'Toggle the target type based on the current graph setting
			If moGraph IsNot Nothing Then
				' The graph's drawing type selects the target option: point target, rectangle
				' range or outside range. Any other graph type, or no graph, falls back to
				' expiration.
				Select Case True
					Case TypeOf moGraph Is CDrawTarget
						optPoint.Checked = True

					Case TypeOf moGraph Is CDrawRectangle
						optRange.Checked = True

					Case TypeOf moGraph Is CDrawOutsideRange
						optDouble.Checked = True

					Case Else
						'default
						optExpiration.Checked = True
				End Select
			Else
				'default
				optExpiration.Checked = True
			End If

		Finally
			' Handlers that check mbInit react normally again once this line runs.
			mbInit = False
		End Try


	End Sub

	''' <summary>
	''' Populate the option chain ui
	''' </summary>
	''' <remarks>Adding to resolve issues 1290, 1287</remarks>
	Public Sub InitOptionChain()
		' The same steps as the chain setup in Initialize, but they read the stored moDP and
		' mcolAllPositions, so this method only works after Initialize.
		Dim sNativeException As String = String.Empty
		Try
			'' option chain
			ctlOptionChain.Initialize(moDP, moDP.NumRec - 1, Nothing, mcolAllPositions)
			lblChainLastUpdated.Text = moDP.OptionData.LastUpdated.ToString
			lblChainLastChange.Text = TimeZoneInfo.ConvertTime(moDP.OptionData.MostRecentQuoteTime, EasternTimeZone(), TimeZoneInfo.Local).ToString

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			' Only exceptions accepted by the filter reach this log. The text left in
			' sNativeException is added after the managed stack trace.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
	End Sub

	''' <summary>
	''' Refresh the option chain ui
	''' </summary>
	''' <remarks>Adding to resolve issues 1290, 1287</remarks>
	Public Sub RefreshChain()
		Dim sNativeException As String = String.Empty
		Try
			'' option chain
			ctlOptionChain.RefreshChain(moDP.OptionData.MostRecentQuoteTime)
			lblChainLastUpdated.Text = moDP.OptionData.LastUpdated.ToString
			lblChainLastChange.Text = TimeZoneInfo.ConvertTime(moDP.OptionData.MostRecentQuoteTime, EasternTimeZone(), TimeZoneInfo.Local).ToString

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
	End Sub

	''' <summary>
	''' Updates only the two time labels and leaves the chain contents alone.
	''' </summary>
	Public Sub RefreshChainUpdateTime()
		Dim sNativeException As String = String.Empty
		Try
			'' option chain's times
			lblChainLastUpdated.Text = moDP.OptionData.LastUpdated.ToString
			lblChainLastChange.Text = TimeZoneInfo.ConvertTime(moDP.OptionData.MostRecentQuoteTime, EasternTimeZone(), TimeZoneInfo.Local).ToString

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
	End Sub

	''' =======================================================================
	''' <summary>
	''' Terminate
	''' </summary>
	''' =======================================================================
	Public Sub Terminate(ByVal oIni As CIni)
		Dim sNativeException As String = String.Empty
		Try

			' UI settings are saved before the sort helpers are disposed.
			SaveUISettings(oIni)

			If (moPlansSort IsNot Nothing) Then moPlansSort.Dispose()
			If (moPositionsSort IsNot Nothing) Then moPositionsSort.Dispose()

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try

	End Sub

	''' =======================================================================
	''' <summary>
	''' RunFinder
	''' </summary>
	''' =======================================================================
	Public Sub RunFinder(ByVal bAutoDirection As Boolean, ByVal nDirection As IOptionFinderSettings.enuOptionFinderDirection)
		Dim sNativeException As String = String.Empty
		Try
			Dim optionFinder As New COptionFinder(moTradePlanManager, moDP)
			Dim lstTemplates As New List(Of ITradePlanTemplate)
			Dim dv As New DataView(mdtPlans)
			Dim oTradePlanTemplate As ITradePlanTemplate
			Dim sSelectedPlan As String
			Dim oTarget As PointF()
			Dim nLastRec As Integer
			Dim nHwnd As IntPtr

			' A reentrancy guard: a second call made while a search runs returns at once. The flag
			' is set before the inner Try, so its Finally always clears it again.
			If mbRunningFinder Then Exit Try
			mbRunningFinder = True

			goMouse.Busy()
			Try
				' Enables the trade buttons and repaints both grids before the search starts.
				EnableFinderUI(True)

				mbAutoDirection = bAutoDirection
				mnDirection = nDirection
				' The last record index comes from CTradePlanUtils and is used for the
				' auto-direction calculation.
				nLastRec = CTradePlanUtils.GetLastRec(moDP)

				InitGraph(moGraph, moSettings.TargetType)

				If ValidateControls() Then

					' Unsaved settings are written first, so the stored settings match the ones
					' the search uses.
					If moSettings.Dirty Then moSettings.Save(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

					'Save the currently selected plan
					If Not chkAutoSelect.Checked Then
						' The current selection is remembered only when auto-select is off, so it
						' can be restored after the grid is reloaded.
						sSelectedPlan = GetSelectedTemplate()
					End If

					'Run the finder using only the templates marked for testing
					For Each oTradePlanTemplate In mlistTemplates
						' The template name goes through SQLFixup before it is put in quotes in
						' the DataView filter. A template is used only when a plan grid row with
						' that name exists and its Test column is True.
						dv.RowFilter = "[Template] = '" & VTLoadSave100.modGeneral.SQLFixup(oTradePlanTemplate.TemplateName) & "'"
						If (dv.Count > 0) AndAlso CBool(dv(0)("Test")) Then
							lstTemplates.Add(oTradePlanTemplate)
						End If
					Next


					If (moGraph IsNot Nothing) Then
						' The target points stay Nothing when there is no graph; GetDirection and
						' Find then receive Nothing.
						oTarget = CType(moGraph.GetProperties(CShort(enuOTGraphProperty.enuTargetPoints)), PointF())
					End If


					'Set Auto Direction
					If mbAutoDirection Then mnDirection = COptionFinder.GetDirection(oTarget, moDP, moSettings, nLastRec)

					Dim bIsFixedTradeSize As Boolean = False
					Dim nFixedAmount As Double = 0
					' Matching is case-insensitive because both sides are upper-cased. Only
					' FixedTradeSize sets the fixed-size flag. For PercentOfEquity, 5 with an
					' equity of 20000 gives 0.05 × 20000 = 1000. Any other method leaves the
					' amount at 0 and the flag False.
					Select Case mtTradeSizeParams.sVTSelectedMethod.ToUpper

						Case "FixedTradeSize".ToUpper
							bIsFixedTradeSize = True
							nFixedAmount = CDbl(mtTradeSizeParams.dFixedTradeSize)

						Case "FixedAmount".ToUpper
							nFixedAmount = CDbl(mtTradeSizeParams.dFixedAmount)

						Case "PercentOfequity".ToUpper
							nFixedAmount = CDbl(mtTradeSizeParams.dPercentOfEQuity / 100) * goBrokerManager.DefaultBroker.DefaultAccount.CurrentEquity
					End Select

					' When the control has no parent form, Find receives a zero window handle.
					If ParentForm Is Nothing Then
						nHwnd = IntPtr.Zero
					Else
						nHwnd = ParentForm.Handle
					End If

					' The results are kept in mlistResults, and later selection and plan building
					' read them from there.
					mlistResults = optionFinder.Find(lstTemplates, moSettings, oTarget, mnDirection, mfInitialQuantity, bIsFixedTradeSize, nFixedAmount, nHwnd)


					'Load the positions results into the positions grid, and the plans results into the plans grid
					LoadPositions(mlistResults)
					' The results are ranked after the position grid is loaded. Then either the
					' remembered plan is selected again or, under auto-select, the selection is
					' cleared and the first row is picked.
					RankResults()
					If Not chkAutoSelect.Checked Then
						SelectTemplate(sSelectedPlan, True)
					Else
						tdbPlans.SelectedRows.Clear()
						moGridPlans.SelectRow(0)
					End If

					' Position row heights are adjusted after the new results are shown.
					UpdatePositionGridRowSize()
				End If

			Finally
				goMouse.Done()
				mbRunningFinder = False
			End Try

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try

	End Sub

	''' =======================================================================
	''' <summary>
	''' EnableFinderUI
	''' </summary>
	''' =======================================================================
	Public Sub EnableFinderUI(ByVal bEnable As Boolean)
		Dim sNativeException As String = String.Empty
		Try
			cmdTrade.Enabled = bEnable
			cmdTradePlan.Enabled = bEnable

			tdbPlans.Refresh()
			tdbPositions.Refresh()


		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try

	End Sub

	''' =======================================================================
	''' <summary>
	''' RecalcRisk
	''' </summary>
	''' =======================================================================
	Public Sub RecalcRisk()
		Dim sNativeException As String = String.Empty
		Try

			goMouse.Busy()
			Try
				If moSettings.Dirty Then moSettings.Save(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

				' The trade buttons are disabled while the position selection handler recomputes
				' the risk for the current selection.
				EnableFinderUI(False)

				moGridPositions_SelectionChanged()

			Finally
				goMouse.Done()
			End Try

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try
	End Sub

	''' =======================================================================
	''' <summary>
	''' GetPlan
	''' </summary>
	''' =======================================================================
	Public Function GetPlan(ByRef bCopyLong As Boolean) As ITradePlan
		Dim sNativeException As String = String.Empty
		Try
			Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(moDP)
			Dim fPlanQuantity As Single
			Dim fQuantity As Single
			Dim nRec As Integer
			Dim oTradePlan As ITradePlan = Nothing
			Dim oNewStep As ITradeStep
			Dim oCondition As ITradeCondition
			Dim lNewStep As Integer
			Dim lStartRow As Integer
			Dim lNumRows As Integer
			Dim oOrder As ITradePlanOrder
			Dim bITM As Boolean
			Dim nExpiration As Integer
			Dim nOffset As Integer
			Dim oResult As COptionFinderResult
            Dim bUseWeeklyOptions As Boolean

			' With no valid last record, no plan is built and Nothing is returned.
			If nLastRec < 0 Then
				GetPlan = Nothing
				Exit Function
			End If

			' The selected result decides which template side is cloned when positions exist.
			oResult = GetSelectedResult()

			'If there's an open position, we should add these legs
			' to the opposite side of the open position
			'Get the existing plan, clear out all steps but first
			'  And only the given condition
			If mcolAllPositions IsNot Nothing Then
				If oResult IsNot Nothing Then
					' With a selected result, its template's long or short plan is cloned and
					' reduced to one empty step. With none, a started plan is cloned and its
					' current step is reused with its conditions cleared, or a new step is added
					' if it has no steps.
					If oResult.LongPlan Then
						oTradePlan = moTradePlanManager.CloneTradePlan(oResult.Template.LongPlan)
					Else
						oTradePlan = moTradePlanManager.CloneTradePlan(oResult.Template.ShortPlan)
					End If
					If oTradePlan IsNot Nothing Then
						oTradePlan.Steps.Clear()
						oNewStep = New CTradeStep
						oTradePlan.Steps.Add(oNewStep)
					End If
				ElseIf (moTradePlan IsNot Nothing) AndAlso moTradePlan.Started Then
					oTradePlan = moTradePlanManager.CloneTradePlan(moTradePlan)
					If oTradePlan.Steps.Count > 0 Then
						oNewStep = oTradePlan.Steps.Item(oTradePlan.CurrentStep)
						oNewStep.Conditions.Clear()
					Else
						oNewStep = New CTradeStep
						oTradePlan.Steps.Add(oNewStep)
					End If
				End If
				' bCopyLong is set False only when positions exist; otherwise the caller's value
				' is left as it was.
				bCopyLong = False
			End If

			' This covers no positions, no result and no started plan, and also a clone that
			' returned Nothing. A fresh plan with one step is created.
			If oTradePlan Is Nothing Then
				oTradePlan = New CTradePlan
				oTradePlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.enuTradePlan
				oNewStep = New CTradeStep
				oTradePlan.Steps.Add(oNewStep)
			End If

			oTradePlan.Symbol = moDP.Symbol
			oTradePlan.Country = moDP.Country
			oTradePlan.Exchange = moDP.Exchange
			oTradePlan.SymbolType = moDP.SymbolType
			oTradePlan.Periodicity = moDP.Periodicity
			oTradePlan.Compression = moDP.Compression
			' The stored initial quantity, a multiple of 100, becomes the base for the percentage
			' quantities below.
			oTradePlan.InitialQuantity = mfInitialQuantity

			oCondition = New CTradeCondition
			oCondition.ConditionType = ITradeCondition.enuConditionType.enuBarData
			oCondition.VirtualType = ITradeCondition.enuVirtualType.enuNone

			'mnNewPositions form StrategyOptionsUserControl contains the number
			'of new trades after the existing ones
			If mnNewPositions > 0 Then

				' For a plan with open positions, the open rows are skipped, so only newly added
				' legs become orders.
				If mbOpenPositions Then
					lStartRow = mnNumOpenPositions
				End If

				' Rows from lStartRow to RowCount − 2 are read. Each row index also indexes
				' mcolAllPositions, so the price grid rows and that list must be in the same
				' order.
				lNumRows = tdbPrices.RowCount - 1
				For nRec = lStartRow To lNumRows - 1
					oOrder = New CTradePlanOrder
					oOrder.OrderType = IOrder.enuOrderType.enuOption
					oOrder.OrderTIF = IOrder.enuTimeInForce.enuGoodTillCancel
					oOrder.OrderRoute = COrderUtils.DefaultRoute
					If mcolAllPositions(nRec).SymbolType <> enuSymbolType.enuOption Then
						oOrder.OrderClass = IOrder.enuOrderClass.enuEquity
					Else
						If mcolAllPositions(nRec).Contract.Call Then
							oOrder.OrderClass = IOrder.enuOrderClass.enuCall
						Else
							oOrder.OrderClass = IOrder.enuOrderClass.enuPut
						End If
						oOrder.OptionContract = mcolAllPositions(nRec).Contract
                        ' The generic settings take the ITM flag, expiration, offset and weekly
                        ' choice from the contract, so the order does not name a fixed contract.
                        ' When the call returns False, those fields keep their defaults.
                        If GetGenericTradePlanSettings(oOrder.OptionContract, moDP, CTradePlanUtils.GetLastRec(moDP), bITM, nExpiration, nOffset, bUseWeeklyOptions) Then
							oOrder.OptionITM = bITM
							oOrder.OptionRoll = 0
							oOrder.OptionExpiration = nExpiration
							oOrder.OptionOffsetAmount = CSng(nOffset)
							oOrder.UseWeeklyOptions = bUseWeeklyOptions
                        End If
                    End If
					' Quantity sign gives the side: positive buys, zero or negative sells. The
					' size is stored as an absolute value.
					If mcolAllPositions(nRec).Quantity > 0 Then
						oOrder.OrderAction = IOrder.enuOrderAction.enuBuy
					Else
						oOrder.OrderAction = IOrder.enuOrderAction.enuSell
					End If
					fQuantity = Math.Abs(mcolAllPositions(nRec).Quantity)
					If oTradePlan.InitialQuantity <> 0 Then
						' The percent is raised in 0.01 steps until truncation gives back the full
						' quantity. With an initial 300 and a quantity of 100, 33.33…% can
						' truncate to 99, and the loop raises it until Fix gives 100. The check on
						' zero avoids dividing by zero.
						oOrder.QuantityPercent = fQuantity / oTradePlan.InitialQuantity * 100
						fPlanQuantity = Fix(oOrder.QuantityPercent / 100 * oTradePlan.InitialQuantity)
						Do While fPlanQuantity < fQuantity
							oOrder.QuantityPercent += 0.01F
							fPlanQuantity = Fix(oOrder.QuantityPercent / 100 * oTradePlan.InitialQuantity)
						Loop
					End If
					oCondition.Orders.Add(oOrder)
				Next nRec
			Else 'no new positions were added

				' With no new legs and no positions list there is nothing to order.
				If mcolAllPositions Is Nothing Then
					Return Nothing
				End If

				For Each oPosition As CPositionInfo In mcolAllPositions
					oOrder = New CTradePlanOrder
					oOrder.OrderType = IOrder.enuOrderType.enuOption
					oOrder.OrderTIF = IOrder.enuTimeInForce.enuGoodTillCancel
					If oPosition.Quantity > 0 Then
						oOrder.OrderAction = IOrder.enuOrderAction.enuBuy
					Else
						oOrder.OrderAction = IOrder.enuOrderAction.enuSell
					End If
					oOrder.OrderClass = oPosition.OrderClass
					' Option legs get the generic contract settings and the contract itself. Share
					' legs get a truncated percent of the initial quantity: 50 shares of 200 gives
					' 25.
					If oOrder.OrderClass = IOrder.enuOrderClass.enuCall OrElse oOrder.OrderClass = IOrder.enuOrderClass.enuPut Then
                        If GetGenericTradePlanSettings(oPosition.Contract, moDP, nLastRec, bITM, nExpiration, nOffset, bUseWeeklyOptions) Then
							oOrder.OptionITM = bITM
							oOrder.OptionRoll = 0
							oOrder.OptionExpiration = nExpiration
							oOrder.OptionOffsetAmount = CSng(nOffset)
							oOrder.UseWeeklyOptions = bUseWeeklyOptions
                        End If
                        oOrder.OptionContract = oPosition.Contract
					Else 'For a Share Sale/Purchase we enter a quantity percent:
						oOrder.QuantityPercent = Fix(oPosition.Quantity / oTradePlan.InitialQuantity * 100)
					End If
					oCondition.Orders.Add(oOrder)
				Next

			End If

			' Every order goes into this single bar-data condition on the working step.
			oNewStep.Conditions.Add(oCondition)

			oTradePlan.IdentifyLegs()


			' The first empty step after the current one becomes the step to go to next. If none
			' is found, an empty step is added at the end and used.
			For nRec = oTradePlan.CurrentStep + 1 To oTradePlan.Steps.Count - 1
				oNewStep = oTradePlan.Steps.Item(nRec)
				If oNewStep.Conditions.Count <= 0 Then
					lNewStep = nRec
					Exit For
				End If
			Next nRec


			If lNewStep <= 0 Then
				oNewStep = New CTradeStep
				oTradePlan.Steps.Add(oNewStep)
				lNewStep = oTradePlan.Steps.Count - 1
			End If
			oCondition.NextStep = lNewStep

			GetPlan = oTradePlan

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
		End Try

	End Function


	Public Function GetProfitLossStats(ByRef fProfitLevel As Single, _
											ByRef fLossLevel1 As Single, _
											ByRef fLossLevel2 As Single, _
											ByRef fHighestRiskLossLevel As Single, _
											ByRef fCommissions As Single, _
											ByRef colPositions As List(Of CPositionInfo), _
											ByRef afTargetPoints As PointF(), _
											ByRef bLongSide As Boolean, _
											ByRef dMultiplierDate As Date, _
											ByRef oSettings As IOptionFinderSettings) As Boolean
		Dim sNativeException As String = String.Empty
        Try
            Dim fTargetPoints() As PointF
            Dim fResultPoints() As PointF


            Dim oIndicatorLib As New VTIndi100.CIndicatorLib
            Dim bUseVTBias As Boolean = (goGlobals.Mode <> enuMode.enuEODExplorer)
            Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(moDP)
            Dim oDP As CNSDPBase

            ' Returns False without touching the ByRef outputs when there is no valid last record.
            If nLastRec < 0 Then
                GetProfitLossStats = False
                Exit Function
            End If

            'Get the target points
            If moGraph IsNot Nothing Then
                fResultPoints = CType(moGraph.GetProperties(CShort(enuOTGraphProperty.enuTargetPoints)), PointF())
            End If


            ' Target points come from the settings, the graph points and the user direction. One
            ' point sets only the first loss level, nine set both, and any other count leaves both
            ' loss levels as they were.
            fTargetPoints = COptionFinder.GetTargetPoints(True, moDP, moSettings, fResultPoints, nLastRec, GetUserDirection(), False)
            If fTargetPoints Is Nothing Then
                'no target, the loss levels stay as they are
            Else

                Select Case fTargetPoints.Length
                    Case 1
                        fLossLevel1 = CSng(moSettings.AdjustedLossAmount1)
                    Case 9
                        fLossLevel1 = CSng(moSettings.AdjustedLossAmount1)
                        fLossLevel2 = CSng(moSettings.AdjustedLossAmount2)
                End Select
            End If

            afTargetPoints = fTargetPoints
            ' Long is the default side. An active plan for this symbol and account overrides it,
            ' and when positions exist the built result's bias overrides it again.
            bLongSide = True

            Dim tplan As ITradePlan = moTradePlanManager.ActiveTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType)
            If tplan IsNot Nothing Then bLongSide = tplan.LongSide


            If mcolAllPositions IsNot Nothing Then
                ' The result is built from a confirmed daily data provider against the Custom
                ' template. bUseVTBias is False only in EOD Explorer mode.
                oDP = CType(moDP.GetDP(enuDPConfirmation.enuConfirmed, enuPeriodicity.enuDaily, 1), COTDPBase)
                Dim oResult As COptionFinderResult = COptionFinder.BuildResult(moTradePlanManager.TradePlanTemplate("Custom"), oDP, moDP, moSettings, fResultPoints, mcolAllPositions, bUseVTBias)

                ' A failed build returns False after the target points and side have already been
                ' written.
                If oResult Is Nothing Then
                    GetProfitLossStats = False
                    Exit Function
                End If

                ' Commissions are always reported as 0. The positions list is handed out as the
                ' same list object, not a copy.
                fCommissions = 0
                fProfitLevel = oResult.ProfitLevel
                fHighestRiskLossLevel = oResult.LossLevel
                colPositions = mcolAllPositions
                bLongSide = oResult.IsLongBias
                dMultiplierDate = oResult.MultiplierDate
            End If

            oSettings = moSettings

            GetProfitLossStats = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
        End Try

    End Function

    ''' <summary>
    ''' US Eastern time, standard and daylight: "Eastern Standard Time" where the system names its
    ''' zones as Windows does, "America/New_York" where it uses the IANA names.
    ''' </summary>
    Private Shared Function EasternTimeZone() As TimeZoneInfo
        Try
            Return TimeZoneInfo.FindSystemTimeZoneById("Eastern Standard Time")
        Catch ex As TimeZoneNotFoundException
            ' When neither ID exists, the second lookup's exception reaches the caller.
            Return TimeZoneInfo.FindSystemTimeZoneById("America/New_York")
        End Try
    End Function

End Class
