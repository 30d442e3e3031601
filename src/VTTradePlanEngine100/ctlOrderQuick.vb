' Provides a user control that edits one order inside a trade plan, addressed by step, condition
' and order indexes. SetOrder loads the order into the text boxes and combo boxes while the change
' handlers are detached. After that, each user edit runs a handler that ends in UpdateOrder, which
' writes the whole form back into the order, recomputes its quantity percent against the plan's
' initial quantity, clears its submission state and raises OnOrderUpdated. The combo boxes are
' filled from the order support object for one symbol type, and UpdateOrder maps their selected
' indexes straight into the arrays it fetches again for the same type, so the combos must be
' refilled whenever the order switches between equity and option. Reset, ResetDisable and
' SymbolOnly clear or lock the form, and a symbol entered by hand is only reported through
' OnSymbolChange.
Imports DravoNo.CIndicatorLibBase
Imports DravoNo.modLocalize
Imports DravoNo.modOTError

Imports VTUtility100
Imports VTUtility100.CUtility
Imports VTUtility100.modUtilityMain
Imports VTUtility100.modUtility

Imports EvveRen.COrderUtils
Imports EvveRen.CDBUtils

Imports VTUtility100.CIni

Imports VTUtility100.modOptionsUtils

Imports VTTradePlanEngine100.CTradePlanUtils

''' <summary>
''' Holds the order being edited along with the plan, symbol and data provider it belongs to; nearly
''' every handler relies on these fields having been set by SetOrder.
''' </summary>
Public Class ctlOrderQuick
  Inherits DravoNo.ctlBase

  ''' <summary>
  ''' Tells OnOrderUpdated listeners where the edited order sits in the plan:
  ''' Steps(StepIndex).Conditions(ConditionIndex).Orders(OrderIndex).
  ''' </summary>
  Public Class CEventArgs
    Public StepIndex As Integer
    Public ConditionIndex As Integer
    Public OrderIndex As Integer
  End Class

  ''' <summary>
  ''' Raised only from the symbol box, after the lookup accepts the entered symbol; the control
  ''' itself neither reloads nor changes the order when it fires.
  ''' </summary>
  Public Event OnSymbolChange(ByVal oSymbol As DravoNo.INSSymbol)
  ''' <summary>
  ''' Raised at the end of every UpdateOrder that finds an order loaded, after all form values have
  ''' been written into it.
  ''' </summary>
  Public Event OnOrderUpdated(ByVal ctlSender As ctlOrderQuick, ByVal oArgs As CEventArgs)

  Private moOTUtility As DravoNo.IOTUtility
  Private moOrderSupport As DravoNo.IOrderSupport 'Order support class for accessing brokerage integration.

  Private moIndicatorLib As DravoNo.CIndicatorLibBase 'The indicator library does caching of loaded libraries!
  ''' <summary>
  ''' Kept so that RefreshOrderData can replay SetOrder; cleared by ResetDisable.
  ''' </summary>
  Private moSymbol As DravoNo.INSSymbol      'NetWorth symbol selected by user, set at initialization
  ''' <summary>
  ''' Supplies the last close, tick size and option data that every price seed and rounding in this
  ''' control uses.
  ''' </summary>
  Private moDP As DravoNo.CNSDPBase          'NetWorth DRPI object corresponding to the selected symbol.
  Private moTradePlan As DravoNo.ITradePlan    'Trade Plan passed into control.
  ''' <summary>
  ''' The live order object that edits are written into; it is Nothing until SetOrder runs and again
  ''' after ResetDisable, and most handlers exit when it is Nothing.
  ''' </summary>
  Private moTPOrder As DravoNo.ITradePlanOrder

  ''' <summary>
  ''' Rebuilt on each SetOrder from the last record's date and close, then handed to the trade
  ''' calculator dialog.
  ''' </summary>
  Private moTradeSize As CTradeSize 'Account information, positions calmuation moduel.

  Private mbReadOnlySymbol As Boolean 'Allows/disallows user editing of symbol
  ''' <summary>
  ''' Stored by SetOrder so that RefreshOrderData and the order type handler can call SetOrder again
  ''' with the same arguments.
  ''' </summary>
  Private mnAdvisor As Integer

  ''' <summary>
  ''' These three indexes stay 0 until the first SetOrder and become -1 after ResetDisable;
  ''' UpdateOrder reads Steps(mnStep).Conditions(mnCondition), so they must be valid whenever
  ''' moTPOrder is set.
  ''' </summary>
  Private mnStep As Integer       'Sub index into the Trade Plan.
  Private mnCondition As Integer  'Sub index into the Trade Plan.
  Private mnOrder As Integer      'Sub index into the Trade Plan.

  ''' <summary>
  ''' Starts at 0 and changes only through the trade calculator; the plan's ApplySpreadRatio is
  ''' called only when the dialog returns a different ratio.
  ''' </summary>
  Private mfSpreadRatio As Single

  ''' <summary>
  ''' Every caption and tooltip goes through TL so that the form follows the active language.
  ''' </summary>
  Protected Overrides Sub TranslateForm()
    fraOrder.Text = TL("Order Editor")
    optOrderBuy.Text = TL("&Buy")
    optOrderSell.Text = TL("&Sell")
    cmdTradeCalculator.Text = TL("&Trade Calculator")
    cmdOptionChain.Text = TL("&Option Chain")
    lblOrderQuantity.Text = TL("Quantity:")
    lblOrderSymbol.Text = TL("Symbol:")
    lblOrderType.Text = TL("Order Type:")
    lblOrderStop.Text = TL("Stop Price:")
    lblOrderLimitPrice.Text = TL("Limit Price:")
    lblOrderTIF.Text = TL("Time in Force:")
    lblOrderRoute.Text = TL("Order Route:")
    lblOrderQuantity.Text = TL("Quantity:")
    chkOrderAllorNone.Text = TL("All or None")

    ttMain.SetToolTip(Me.optOrderBuy, TL("Click this to set order to buy."))
    ttMain.SetToolTip(Me.optOrderSell, TL("Click this to set order to sell."))

    ttMain.SetToolTip(Me.txtOrderQuantity, TL("Enter order quantity here."))
    ttMain.SetToolTip(Me.txtOrderLimitPrice, TL("Enter order limit price here."))
    ttMain.SetToolTip(Me.txtOrderStopPrice, TL("Enter order stop price here."))

    ttMain.SetToolTip(Me.cmbOrderRoutes, TL("Select the order route here."))
    ttMain.SetToolTip(Me.cmbOrderTIFs, TL("Select the order time in force here."))
    ttMain.SetToolTip(Me.cmbOrderTypes, TL("Select the order type here."))

    ttMain.SetToolTip(Me.cmdTradeCalculator, TL("Click this to use trade calculator."))
    ttMain.SetToolTip(Me.cmdOptionChain, TL("Click this to use option chain selector."))
  End Sub

  ''' <summary>
  ''' Recolours first, so the colour tracks the checked state even when UpdateOrder exits early
  ''' because no order is loaded.
  ''' </summary>
  Private Sub optOrderBuy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      UpdateActionColor()
      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      ' FilterNativeException has already filled sStack while the When clause ran; exceptions for
      ' which it returns False are not caught here and propagate.
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Same order of steps as the buy handler: colour first, then write the order.
  ''' </summary>
  Private Sub optOrderSell_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      UpdateActionColor()
      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Maps the new selection through the GetOrderTypes array for the current symbol type, so the
  ''' combo items must be in that array's order. It seeds a price for the new type and reloads the
  ''' form from the order before writing it back.
  ''' </summary>
  Private Sub cmbOrderTypes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      If moTPOrder Is Nothing Then Exit Sub
      Dim anOrderTypes() As DravoNo.IOrder.enuOrderType
      Dim dPrice As Double

      Dim nSymbolType As DravoNo.enuSymbolType
      Dim nOldOrderType As DravoNo.IOrder.enuOrderType
      Dim oOption As DravoNo.IOption
      Dim oOptionContract As DravoNo.IOptionContract

      ' Call and put classes use the option contract order types; any other class uses the data
      ' provider's own symbol type.
      If moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Call_ OrElse _
          moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Put Then
        nSymbolType = DravoNo.enuSymbolType.OptionContract
      Else
        nSymbolType = moDP.SymbolType
      End If

      ' The old type decides whether an existing absolute price can be carried across to the new
      ' type.
      nOldOrderType = moTPOrder.OrderType

      moOrderSupport.GetOrderTypes(nSymbolType, anOrderTypes)
      moTPOrder.OrderType = anOrderTypes(cmbOrderTypes.SelectedIndex)

      If moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Call_ OrElse _
          moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Put Then
        ' For options, the seed is the last trade of the contract resolved at the last record; if
        ' no contract resolves, dPrice stays 0.
        oOption = moTPOrder.GetOptionContract(moDP, GetLastRec(moDP))
        If oOption IsNot Nothing Then
          oOptionContract = moDP.OptionData.GetOptionContract(oOption.Symbol)
          dPrice = oOptionContract.Last
        End If
      Else
        dPrice = moDP.Close(GetLastRec(moDP))
      End If

      ' Option prices are rounded with the underlying data provider's tick size as well.
      dPrice = RoundPrice(dPrice, moDP.TickSize)
      If IsLimitOrder(moTPOrder.OrderType) = True Then
        ' An absolute stop price (unit NotApplicable, above 0) is carried over to the limit. For
        ' example, a stop at 50.25 changed to a limit order gives a limit of 50.25; otherwise the
        ' limit starts at the current rounded price.
        If IsStopOrder(nOldOrderType) = True AndAlso moTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable AndAlso moTPOrder.StopOffset > 0 Then
          moTPOrder.LimitOffset = moTPOrder.StopOffset
        Else
          moTPOrder.LimitOffset = dPrice
        End If
        moTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable
      End If

      ' Mirrors the limit case: an absolute limit price above 0 from a limit type becomes the stop
      ' price, and otherwise the current price is used.
      If IsStopOrder(moTPOrder.OrderType) = True Then
        If IsLimitOrder(nOldOrderType) = True AndAlso moTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable AndAlso moTPOrder.LimitOffset > 0 Then
          moTPOrder.StopOffset = moTPOrder.LimitOffset
        Else
          moTPOrder.StopOffset = dPrice
        End If
        moTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable
      End If

      ' SetOrder redraws the boxes from the seeded offsets with events detached, and it also
      ' rebuilds moTradeSize. UpdateOrder then writes the form back and raises OnOrderUpdated.
      SetOrder(moTradePlan, moSymbol, moDP, mnAdvisor, mnStep, mnCondition, mnOrder)
      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Stores the chosen route as the default in the brokerage settings so that PopulateOrderRoutes
  ''' preselects it next time.
  ''' </summary>
  Private Sub cmbOrderRoutes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      Dim oSettings As CIni

      oSettings = New CIni(BrokerageDBPath(), INITableName)

      ' Must run before the save so that moTPOrder.OrderRoute already holds the newly selected
      ' route.
      UpdateOrder()

      '  Now save the selection.
      Call oSettings.SaveData("Order Route", "Default", moTPOrder.OrderRoute.ToString)

      oSettings.Dispose()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  Private Sub cmbOrderTIFs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Any quantity edit marks the plan as Custom, then writes the order back.
  ''' </summary>
  Private Sub txtOrderQuantity_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      If moTradePlan Is Nothing Then Exit Sub
      'Any change to the quantity triggers a change in Trade Plan type for this Trade Plan.
      '  This allows the save menu to trigger off the Trade Plan type rather than have a
      '  specific save button.  If the trade plan type is Favorite, then the menu option
      '  should save the trade plan into the database, otherwise, if the trade plan type is
      '  custom, then the menu option should say 'Save As.'
      moTradePlan.TradePlanBase = "Custom"

      '  if this is the first step, then we need to set up the starting quantity.  The runner
      '  computes it, so we don't have to set it here.  If the user wants something else, then
      '  the entered value is considered the starting quantity.
      If mnStep = 0 AndAlso moTradePlan.InitialQuantity <= 0 Then
        ' Gives the first step a base of 100 so that UpdateOrder's percent calculation has a
        ' nonzero divisor; typing 50 then stores 50 percent.
        moTradePlan.InitialQuantity = 100
      End If

      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Filters keystrokes only: the price boxes accept digits, '.' and control keys, while the
  ''' quantity box rejects '.'. Setting Handled drops the key. Text that arrives without key
  ''' presses, such as a paste, reaches UpdateOrder, where a value that does not parse falls back to
  ''' 0 or to the current price.
  ''' </summary>
  Private Sub Numeric_KeyPress(ByVal sender As System.Object, _
                               ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOrderQuantity.KeyPress, _
                                                                                         txtOrderLimitPrice.KeyPress, _
                                                                                         txtOrderStopPrice.KeyPress
    Dim sStack As String = String.Empty

    Try
      If sender Is txtOrderLimitPrice OrElse sender Is txtOrderStopPrice Then
        If e.KeyChar = "."c Then
          '  Allow '.'
        ElseIf Char.IsDigit(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
          '  Allow all other digits and editorial control characters.
        Else
          '  Don't allow all other characters.
          e.Handled = True
        End If

      ElseIf sender Is txtOrderQuantity Then
        If e.KeyChar = "."c Then
          '  Don't allow '.'
          e.Handled = True
        ElseIf Char.IsDigit(e.KeyChar) = True OrElse Char.IsControl(e.KeyChar) = True Then
          '  Allow all other digits and editorial control characters.
        Else
          '  Don't allow all other characters.
          e.Handled = True
        End If
      End If

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Typing a limit price turns any template offset into an absolute price (unit NotApplicable), so
  ''' UpdateOrder stores the box value rather than keeping the offset.
  ''' </summary>
  Private Sub txtOrderLimitPrice_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      If moTPOrder Is Nothing Then Exit Sub

      moTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable

      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Same rule for the stop box: a typed value becomes an absolute stop price.
  ''' </summary>
  Private Sub txtOrderStopPrice_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      If moTPOrder Is Nothing Then Exit Sub
      moTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable

      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' On Enter, looks up the display text converted to its native form, with "US" passed to
  ''' GetSymbolInfo.
  ''' </summary>
  Private Sub txtOrderSymbol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOrderSymbol.KeyDown
    Dim sStack As String = String.Empty
    Dim oSymbol As DravoNo.INSSymbol

    Try
      If e.KeyCode = Keys.Enter Then
        If moOTUtility.GetSymbolInfo(goGlobals.NativeSymbol(txtOrderSymbol.Text), "US", oSymbol) = True Then
          ' AndAlso binds tighter than OrElse, so this accepts general symbols, and futures only
          ' when they are not continuous contracts.
          If oSymbol.SymbolType = DravoNo.enuSymbolType.GeneralSymbol OrElse _
             oSymbol.SymbolType = DravoNo.enuSymbolType.Future AndAlso IsContinuousContract(oSymbol.Symbol) = False Then

            ' Only the event is raised; moSymbol, moDP and the order stay as they were.
            RaiseEvent OnSymbolChange(oSymbol)

          Else
            MsgBox(TL("The entered symbol '%1' is not supported.  Please re-enter.", txtOrderSymbol.Text), _
                   MsgBoxStyle.Information, TL("Symbol Not Supported!"))
          End If

        Else
          MsgBox(TL("The entered symbol '%1' could not be found.  Please re-enter.", txtOrderSymbol.Text), _
                 MsgBoxStyle.Information, TL("Symbol Not Found!"))
        End If
      End If

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' The All or None box is written to the order through UpdateOrder like every other field.
  ''' </summary>
  Private Sub chkOrderAllorNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim sStack As String = String.Empty

    Try
      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Loads trade size parameters from the profile settings section "AllocationControl" and shows
  ''' the allocation dialog modally. On OK it applies any new spread ratio and puts the returned
  ''' quantity into the quantity box.
  ''' </summary>
  Private Sub cmdTradeCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTradeCalculator.Click
    Dim sStack As String = String.Empty

    Try
      Dim frmCalculator As frmAllocation

      Dim oSettings As CIni
      Dim oProfSettings As CIni

      Dim fSpreadRatio As Single
      Dim nNewQuant As Single

      Dim oResult As System.Windows.Forms.DialogResult

      oSettings = New CIni(BrokerageDBPath(), INITableName)
      oProfSettings = New CIni(ProfileDBPath(moOTUtility.ProfileName), INITableName)

      Dim TradeSizeParams As CTradeSize.TypeTradeSizeParameters
      TradeSizeParams = moTradeSize.LoadParameters(oProfSettings, "AllocationControl", moDP)

      frmCalculator = New frmAllocation
      Call frmCalculator.Initialize(moDP, moTradePlan, moTradeSize, TradeSizeParams, mfSpreadRatio, oSettings, False)

      oResult = frmCalculator.ShowDialog(Me.Parent)
      If oResult = Windows.Forms.DialogResult.OK Then
        Call frmCalculator.GetValues(nNewQuant, fSpreadRatio)

        If mfSpreadRatio <> fSpreadRatio Then
          mfSpreadRatio = fSpreadRatio
          moTradePlan.ApplySpreadRatio(mfSpreadRatio)
        End If

        If moTradePlan.HasOptionOrders Then
          ' CInt rounds 0.01 × quantity to the nearest integer, so the result is a multiple of
          ' 100; for example, 1,249 becomes 12.49, then 12, then 1,200.
          nNewQuant = Fix(CInt(0.01F * nNewQuant) / 0.01F)
        End If
        If moTPOrder.OptionContract IsNot Nothing Then
          ' Converts underlying units into contracts, truncating; for example, 1,200 with a
          ' contract unit of 100 gives 12.
          nNewQuant = Fix(nNewQuant / moTPOrder.OptionContract.Unit)
        End If

        ' Negative results leave the box unchanged, and values above 10,000,000 fall back to
        ' DefaultQuantity. Setting Text runs txtOrderQuantity_TextChanged, and through it
        ' UpdateOrder, whenever the handlers are attached.
        If nNewQuant >= 0 Then
          If CDec(nNewQuant) >= 0 And CDec(nNewQuant) <= 10000000 Then
            Me.txtOrderQuantity.Text = nNewQuant.ToString
          Else
            Me.txtOrderQuantity.Text = DefaultQuantity.ToString
          End If
        End If

      End If

      '  Free memory
      Call frmCalculator.Terminate(oSettings, oProfSettings)
      frmCalculator = Nothing
      ' Both settings objects are disposed only after Terminate has received them.
      oSettings.Dispose()
      oProfSettings.Dispose()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Lets the user pick an option contract for the order from the chain at the last record, then
  ''' switches the combo boxes, prices and symbol box to that contract.
  ''' </summary>
  Private Sub cmdOptionChain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOptionChain.Click
    Dim sStack As String = String.Empty

    Try
      Dim anOrderTypes() As DravoNo.IOrder.enuOrderType
      Dim bDummy As Boolean
      Dim nDummy As Integer
      Dim dPrice As Double

      Dim oOptCh As frmOptionChain
      Dim oRslt As System.Windows.Forms.DialogResult
      Dim oOptionContract As DravoNo.IOptionContract

      oOptCh = New frmOptionChain

      If moTPOrder Is Nothing Then
        Exit Sub
      End If

      Dim nLastRec As Integer = GetLastRec(moDP)
      ' A data provider with no records gives no last record, so no chain is shown.
      If nLastRec < 0 Then Exit Sub

      If oOptCh.Initialize(moDP, nLastRec, True, False, "", moSymbol.Name, Me.ParentForm) = False Then
        Exit Sub
      End If

      oRslt = oOptCh.ShowDialog(Me)
      If oRslt = Windows.Forms.DialogResult.OK Then
        ' Only the returned contract is used; the other outputs of GetValue are discarded.
        oOptionContract = oOptCh.GetValue(nDummy, nDummy, bDummy, nDummy)
        If oOptionContract IsNot Nothing Then
          moOrderSupport.GetOrderTypes(DravoNo.enuSymbolType.OptionContract, anOrderTypes)
          ' A current order type that option contracts do not offer is replaced by a market order
          ' with a Day time in force.
          If Array.IndexOf(anOrderTypes, moTPOrder.OrderType) < 0 Then
            moTPOrder.OrderType = DravoNo.IOrder.enuOrderType.MarketOrder
            moTPOrder.OrderTIF = DravoNo.IOrder.enuTimeInForce.[Day]
          End If

          ' Detaching the handlers keeps the combo refills and box edits below from each running
          ' UpdateOrder against a half-changed form.
          EnableUIEvents(False)
          Try
            InitOrderTypes(DravoNo.enuSymbolType.OptionContract)

            InitOrderParameters(DravoNo.enuSymbolType.OptionContract, moTPOrder.OrderType)

            ' This applies when the order is not yet a call or put: the quantity becomes 1
            ' contract, which UpdateOrder multiplies by the contract unit, and an empty plan gets
            ' an initial quantity of 100.
            If moTPOrder.OrderClass <> DravoNo.IOrder.enuOrderClass.Call_ AndAlso moTPOrder.OrderClass <> DravoNo.IOrder.enuOrderClass.Put Then
              txtOrderQuantity.Text = "1"

              '  If the trade plan is empty...
              If moTradePlan.InitialQuantity = 0 Then
                moTradePlan.InitialQuantity = 100
              End If
            End If

            ' The contract's last price, rounded to the underlying tick size, seeds whichever of
            ' the limit and stop prices the order type uses. Marking the units NotApplicable makes
            ' UpdateOrder keep these box values.
            dPrice = RoundPrice(oOptionContract.Last, moDP.TickSize)
            If IsLimitOrder(moTPOrder.OrderType) = True Then
              txtOrderLimitPrice.Text = dPrice.ToString
              moTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable
            End If
            If IsStopOrder(moTPOrder.OrderType) = True Then
              txtOrderStopPrice.Text = dPrice.ToString
              moTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable
            End If

          Finally
            EnableUIEvents(True)
          End Try
          ' IsSymbolMatched compares the symbol box against this same short description.
          txtOrderSymbol.Text = OptionContractDescriptionShort(oOptionContract.Contract.Symbol, False)
          ' Setting the contract before UpdateOrder makes it switch the order class to Call_ or
          ' Put and refresh the option settings.
          moTPOrder.OptionContract = oOptionContract.Contract
          UpdateOrder()
        End If
      End If

      '  Memory cleanup.
      oOptCh.Dispose()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), True)
    End Try
  End Sub

  ''' <summary>
  ''' Must run before any other member, because every later path uses moOrderSupport and
  ''' moOTUtility. It fills the combos for market orders on the given symbol type but attaches no
  ''' change handlers; those are attached by EnableUIEvents(True).
  ''' </summary>
  Public Sub Initialize(ByVal oOTUtility As DravoNo.IOTUtility, _
                        ByVal oOrderSupport As DravoNo.IOrderSupport, _
                        ByVal sSymbol As String, _
                        ByVal nSymbolType As DravoNo.enuSymbolType, _
                        ByVal bReadOnlySymbol As Boolean)
    Dim sStack As String = String.Empty

    Try
      moOTUtility = oOTUtility
      moIndicatorLib = moOTUtility.IndicatorLib
      moOrderSupport = oOrderSupport
      mbReadOnlySymbol = bReadOnlySymbol
      InitOrderTypes(nSymbolType) 'Initialize the order types and parameters
      InitOrderParameters(nSymbolType, DravoNo.IOrder.enuOrderType.MarketOrder)

      txtOrderSymbol.Text = goGlobals.DisplaySymbol(sSymbol)

      cmdOptionChain.BackColor = System.Drawing.SystemColors.Control
      cmdTradeCalculator.BackColor = System.Drawing.SystemColors.Control

      optOrderBuy.BackColor = System.Drawing.SystemColors.Control
      optOrderSell.BackColor = System.Drawing.SystemColors.Control

      ' The symbol box is read-only when the caller asks for it, and also in DUMODE.
      txtOrderSymbol.ReadOnly = mbReadOnlySymbol OrElse goGlobals.Mode = DravoNo.enuMode.DUMODE

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Disables every input except the symbol box; the order, event handlers and field values are
  ''' left untouched.
  ''' </summary>
  Public Sub SymbolOnly()
    Dim sStack As String = String.Empty

    Try
      '  Disable all but the symbol field.
      Me.optOrderBuy.Enabled = False
      Me.optOrderSell.Enabled = False
      Me.txtOrderQuantity.Enabled = False
      Me.txtOrderSymbol.Enabled = True
      Me.cmdTradeCalculator.Enabled = False
      Me.cmdOptionChain.Enabled = False
      Me.cmbOrderRoutes.Enabled = False
      Me.cmbOrderTIFs.Enabled = False
      Me.cmbOrderTypes.Enabled = False
      Me.txtOrderLimitPrice.Enabled = False
      Me.txtOrderStopPrice.Enabled = False
      Me.chkOrderAllorNone.Enabled = False

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Returns the form to its defaults, disables every input, then drops all object references and
  ''' sets the indexes to -1. Afterwards the handlers exit at their Nothing checks and
  ''' RefreshOrderData does nothing, until the next SetOrder.
  ''' </summary>
  Public Sub ResetDisable(ByVal sSymbol As String, _
                          ByVal nSymbolType As DravoNo.enuSymbolType)
    Dim sStack As String = String.Empty
    Dim anOrderTypes() As DravoNo.IOrder.enuOrderType

    Try
      EnableUIEvents(False)
      Try
        '  First, initialize the order types and parameters.
        InitOrderTypes(nSymbolType)
        InitOrderParameters(nSymbolType, DravoNo.IOrder.enuOrderType.MarketOrder)
        '  In the overwhelming probability, market order exists for all symbol types.
        moOrderSupport.GetOrderTypes(nSymbolType, anOrderTypes)
        ' If the market order were missing, IndexOf would return -1, which leaves the combo with
        ' no selection.
        Me.cmbOrderTypes.SelectedIndex = Array.IndexOf(anOrderTypes, DravoNo.IOrder.enuOrderType.MarketOrder)

        '  Set the symbol.
        Me.optOrderBuy.Checked = False
        Me.optOrderSell.Checked = False
        Me.chkOrderAllorNone.Checked = False
        If goGlobals.Mode = DravoNo.enuMode.DUMODE Then
          ' "SYM" is the same placeholder that SetOrder shows in DUMODE and that IsSymbolMatched
          ' expects there.
          txtOrderSymbol.Text = "SYM"
        Else
          txtOrderSymbol.Text = goGlobals.DisplaySymbol(sSymbol)
        End If

        '  Clear existing.
        Me.txtOrderQuantity.Text = "0"
        Me.txtOrderLimitPrice.Text = ""
        Me.txtOrderStopPrice.Text = ""

        '  Date type defaults.
        Me.cmbOrderTIFs.SelectedItem = OrderTIFToString(DravoNo.IOrder.enuTimeInForce.[Day])
        Me.cmbOrderRoutes.SelectedItem = moOrderSupport.DefaultRoute

        '  Now disable everything.
        Me.optOrderBuy.Enabled = False
        Me.optOrderSell.Enabled = False
        Me.txtOrderSymbol.Enabled = False
        Me.txtOrderQuantity.Enabled = False
        Me.cmdTradeCalculator.Enabled = False
        Me.cmdOptionChain.Enabled = False
        Me.cmbOrderRoutes.Enabled = False
        Me.cmbOrderTIFs.Enabled = False
        Me.cmbOrderTypes.Enabled = False
        Me.txtOrderLimitPrice.Enabled = False
        Me.txtOrderStopPrice.Enabled = False
        Me.chkOrderAllorNone.Enabled = False

        ' Both action buttons are unchecked at this point, so both get the neutral colour.
        UpdateActionColor()
      Finally
        EnableUIEvents(True)
      End Try

      '  Clear control to laod something new.  This control will live 
      '  for a long time, we want to clear references to other objects
      '  so that the GC has a chance to free up memory that is no longer
      '  needed.
      moDP = Nothing
      moSymbol = Nothing
      moTradePlan = Nothing
      moTradeSize = Nothing

      moTPOrder = Nothing
      mnStep = -1
      mnCondition = -1
      mnOrder = -1

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Clears the form like ResetDisable but leaves the controls enabled and keeps the loaded order.
  ''' The order is forced back to an equity order without a contract, then the cleared form is
  ''' written into it.
  ''' </summary>
  Public Sub Reset(ByVal sSymbol As String, _
                   ByVal nSymbolType As DravoNo.enuSymbolType)
    Dim sStack As String = String.Empty
    Dim anOrderTypes() As DravoNo.IOrder.enuOrderType

    Try
      EnableUIEvents(False)
      Try
        '  First, initialize the order types and parameters.
        InitOrderTypes(nSymbolType)
        InitOrderParameters(nSymbolType, DravoNo.IOrder.enuOrderType.MarketOrder)
        '  In the overwhelming probability, market order exists for all symbol types.
        moOrderSupport.GetOrderTypes(nSymbolType, anOrderTypes)
        Me.cmbOrderTypes.SelectedIndex = Array.IndexOf(anOrderTypes, DravoNo.IOrder.enuOrderType.MarketOrder)

        '  Set the symbol.
        Me.optOrderBuy.Checked = False
        Me.optOrderSell.Checked = False
        Me.chkOrderAllorNone.Checked = False
        If goGlobals.Mode = DravoNo.enuMode.DUMODE Then
          txtOrderSymbol.Text = "SYM"
        Else
          txtOrderSymbol.Text = goGlobals.DisplaySymbol(sSymbol)
        End If

        '  Clear existing.
        Me.txtOrderQuantity.Text = "0"
        Me.txtOrderLimitPrice.Text = ""
        Me.txtOrderStopPrice.Text = ""

        ' With the order present, only the class and contract are forced here; quantity, prices
        ' and the rest follow from the form in UpdateOrder.
        If moTPOrder IsNot Nothing Then
          '  Null out anything that can't be validated.
          moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Equity
          moTPOrder.OptionContract = Nothing
        End If

        '  Date type defaults.
        Me.cmbOrderTIFs.SelectedItem = OrderTIFToString(DravoNo.IOrder.enuTimeInForce.[Day])
        Me.cmbOrderRoutes.SelectedItem = moOrderSupport.DefaultRoute

        UpdateActionColor()
      Finally
        EnableUIEvents(True)
      End Try

      ' Runs once, after the handlers are back. With the quantity box at "0", the quantity percent
      ' becomes 0, and with neither action checked the order keeps its previous action.
      UpdateOrder()

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Loads one order into the form. It stores the plan, symbol and data provider and rebuilds
  ''' moTradeSize, then, with events detached, resolves the order and fills every field from it. It
  ''' never calls UpdateOrder, so loading neither changes the order nor raises OnOrderUpdated.
  ''' </summary>
  Public Sub SetOrder(ByVal oTradePlan As DravoNo.ITradePlan, _
                      ByVal oSymbol As DravoNo.INSSymbol, _
                      ByVal oDP As DravoNo.CNSDPBase, _
                      ByVal nAdvisor As Integer, _
                      ByVal nStep As Integer, _
                      ByVal nCondition As Integer, _
                      ByVal nOrder As Integer)
    Dim sStack As String = String.Empty
    Dim bLongMode As Boolean
    Dim dPrice As Double
    Dim nQuantity As Single
    Dim nQuantityPercent As Single
    Dim nLastRec As Integer
    Dim nOptionType As DravoNo.enuSymbolType
    Dim nStepStartRec As Integer

    Dim nUnderlyerLegID As Integer
    Dim oCondition As DravoNo.ITradeCondition
    Dim oOption As DravoNo.IOption
    Dim oStep As DravoNo.ITradeStep
    Dim oExitInfo As DravoNo.INSStops.TypeExitInfo

    Try
      moTradePlan = oTradePlan
      moSymbol = oSymbol
      moDP = oDP

      nLastRec = GetLastRec(moDP)
      ' The trade size object is priced from the last record's date and close.
      moTradeSize = New CTradeSize(oSymbol, moDP.Date(nLastRec), moDP.Close(nLastRec), _
                    nAdvisor, moOrderSupport, moOTUtility.ProfileName, False)

      moTradeSize.UpdateAccount(moTradePlan.AccountName)

      EnableUIEvents(False)
      Try
        '  Set step stuff
        oStep = oTradePlan.Steps(nStep)
        oCondition = oStep.Conditions(nCondition)
        moTPOrder = oCondition.Orders(nOrder)

        oOption = moTPOrder.GetOptionContract(oDP, nLastRec)
        nStepStartRec = GetStepStartRec(oStep, oDP)
        nUnderlyerLegID = oTradePlan.UnderlyerLegID()
        dPrice = oDP.Close(nLastRec)

        ' A positive expected leg quantity at this step counts as long; that side is passed to the
        ' stop's CalculateExit below.
        nQuantity = oTradePlan.GetExpectedLegQuantity(moTPOrder.LegID, nStep)
        bLongMode = nQuantity > 0

        With moTPOrder
          ' Only these four classes use the data provider's symbol type and plain symbol display.
          If .OrderClass = DravoNo.IOrder.enuOrderClass.Stock OrElse _
              .OrderClass = DravoNo.IOrder.enuOrderClass.[Short] OrElse _
              .OrderClass = DravoNo.IOrder.enuOrderClass.Equity OrElse _
              .OrderClass = DravoNo.IOrder.enuOrderClass.EquityBuySell Then
            nOptionType = oDP.SymbolType

            If goGlobals.Mode = DravoNo.enuMode.DUMODE Then
              txtOrderSymbol.Text = "SYM"
            Else
              txtOrderSymbol.Text = goGlobals.DisplaySymbol(oDP.Symbol)
            End If

          Else
            nOptionType = DravoNo.enuSymbolType.OptionContract
            ' Every class that is not one of the four equity classes is treated as an option here.
            ' The symbol box shows the short contract description, or a placeholder when no
            ' contract can be resolved at the last record.
            txtOrderSymbol.Text = If(oOption Is Nothing, "UKN OPT", OptionContractDescriptionShort(oOption.Symbol, False))
          End If

          ' Range validation for fields
          InitOrderTypes(nOptionType)
          InitOrderParameters(nOptionType, .OrderType)

          ' Converts the stored percent back into a quantity for the box. For example, 50 percent
          ' of an initial 300 gives 150; for a call with a unit of 100 that becomes 1.5, which Fix
          ' then cuts to 1 contract.
          nQuantityPercent = Fix(.QuantityPercent / 100 * oTradePlan.InitialQuantity)
          If .OrderClass = DravoNo.IOrder.enuOrderClass.Call_ OrElse .OrderClass = DravoNo.IOrder.enuOrderClass.Put Then
            If .OptionContract IsNot Nothing Then
              nQuantityPercent /= .OptionContract.Unit
            Else
              ' Without a contract, 100 units per contract is assumed, which matches the
              ' multiplier in UpdateOrder.
              nQuantityPercent /= 100
            End If
          End If

          nQuantityPercent = Fix(nQuantityPercent)

          ' Set Quantity, OrderAction, OrderType, Prices, TIF, AllorNone
          txtOrderQuantity.Text = nQuantityPercent.ToString
          ' Buy and BuyToCover check the buy button, and Sell and SellShort check the sell button;
          ' any other action leaves both unchecked.
          optOrderBuy.Checked = .OrderAction = DravoNo.IOrder.enuOrderAction.Buy OrElse .OrderAction = DravoNo.IOrder.enuOrderAction.BuyToCover
          optOrderSell.Checked = .OrderAction = DravoNo.IOrder.enuOrderAction.Sell OrElse .OrderAction = DravoNo.IOrder.enuOrderAction.SellShort

          ' Selection is by display text; a type missing from the refilled list leaves the
          ' selection that PopulateOrderTypes chose.
          cmbOrderTypes.SelectedItem = OrderTypeToString(.OrderType)

          If IsLimitOrder(.OrderType) Then
            If .LimitOffsetUnit <> DravoNo.IOrder.enuOffsetUnit.BasedOn Then
              ' Any unit other than BasedOn is converted by GetPriceFromOffset from offset,
              ' direction, unit and ATR periods, relative to the last close.
              txtOrderLimitPrice.Text = FormatPrice(GetPriceFromOffset(oDP, nLastRec, .ATRPeriods, .LimitOffset, .LimitOffsetDirection, .LimitOffsetUnit, dPrice, True))
            Else
              If oCondition.Stop IsNot Nothing Then
                ' With a BasedOn unit, the price shown is the current loss level of the
                ' condition's stop, computed from the step's starting record.
                oCondition.Stop.CalculateExit(bLongMode, oDP, moIndicatorLib, nStepStartRec, dPrice, True, Nothing, Nothing, Nothing, oExitInfo)
              End If
              txtOrderLimitPrice.Text = FormatPrice(oExitInfo.fCurrentLossLevel)
            End If
          Else
            txtOrderLimitPrice.Text = ""
          End If

          If IsStopOrder(.OrderType) Then
            If .StopOffsetUnit <> DravoNo.IOrder.enuOffsetUnit.BasedOn Then
              ' Same conversion as for the limit price, using the stop offset fields.
              txtOrderStopPrice.Text = FormatPrice(GetPriceFromOffset(oDP, nLastRec, .ATRPeriods, .StopOffset, .StopOffsetDirection, .StopOffsetUnit, dPrice, True))
            Else
              If oCondition.Stop IsNot Nothing Then
                oCondition.Stop.CalculateExit(bLongMode, oDP, moIndicatorLib, nStepStartRec, dPrice, True, Nothing, Nothing, Nothing, oExitInfo)
              End If
              txtOrderStopPrice.Text = FormatPrice(oExitInfo.fCurrentLossLevel)
            End If
          Else
            txtOrderStopPrice.Text = ""
          End If

          ' A price box is editable only when the order type uses that price and the condition has
          ' no virtual dependent.
          txtOrderLimitPrice.Enabled = Not (HasVirtualDependent(oCondition) OrElse Not IsLimitOrder(.OrderType))
          txtOrderStopPrice.Enabled = Not (HasVirtualDependent(oCondition) OrElse Not IsStopOrder(.OrderType))

          cmbOrderTIFs.SelectedItem = OrderTIFToString(.OrderTIF)
          chkOrderAllorNone.Checked = .AllorNone

          ' Enable/Disable Controls
          Me.optOrderBuy.Enabled = Not .OrderFilled
          Me.optOrderSell.Enabled = Not .OrderFilled
          Me.txtOrderQuantity.Enabled = Not .OrderFilled
          Me.txtOrderSymbol.Enabled = Not mbReadOnlySymbol
          Me.cmdTradeCalculator.Enabled = Not .OrderFilled
          ' The option chain also needs a data provider that is not a calculated non-daily period,
          ' that supports options, and a brokerage that supports option contracts.
          Me.cmdOptionChain.Enabled = Not .OrderFilled AndAlso Not (oDP.Period.Calculated AndAlso oDP.Period.Periodicity <> DravoNo.enuPeriodicity.Daily) AndAlso oDP.SupportsOptions AndAlso moOrderSupport.SymbolTypeSupported(DravoNo.enuSymbolType.OptionContract)
          Me.cmbOrderRoutes.Enabled = Not .OrderFilled
          Me.cmbOrderTIFs.Enabled = Not .OrderFilled
          Me.cmbOrderTypes.Enabled = Not .OrderFilled
          Me.chkOrderAllorNone.Enabled = Not .OrderFilled
        End With

        ' Called directly because the CheckedChanged handlers are detached while the buttons are
        ' set.
        UpdateActionColor()

        ' Save indexes
        mnAdvisor = nAdvisor
        mnStep = nStep
        mnCondition = nCondition
        mnOrder = nOrder
      Finally
        EnableUIEvents(True)
      End Try

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Reloads the form from the same order, for example after prices change; it does nothing until
  ''' SetOrder has stored a plan, symbol and data provider.
  ''' </summary>
  Public Sub RefreshOrderData()
    Dim sStack As String = String.Empty

    Try
      If moTradePlan Is Nothing OrElse moSymbol Is Nothing OrElse moDP Is Nothing Then Exit Sub

      SetOrder(moTradePlan, moSymbol, moDP, mnAdvisor, mnStep, mnCondition, mnOrder)

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Refreshes the trade size account from the plan's AccountName; before the first SetOrder,
  ''' moTradeSize is Nothing and nothing happens.
  ''' </summary>
  Public Sub UpdateAccount(ByVal sAccount As String)
    Dim sStack As String = String.Empty

    Try
      If moTradeSize IsNot Nothing Then
        moTradeSize.UpdateAccount(moTradePlan.AccountName)
      End If

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Sub

  ''' <summary>
  ''' Tells whether the symbol box still shows what the loaded order would display: "SYM" in DUMODE,
  ''' the contract's short description for an option, or else the display form of the data provider
  ''' symbol. The comparison ignores case.
  ''' </summary>
  Public Function IsSymbolMatched() As Boolean
    Dim sStack As String = String.Empty

    Try
      If Not moTPOrder Is Nothing Then

        '  FIRST use test (integration) is a special case.
        If goGlobals.Mode = DravoNo.enuMode.DUMODE Then
          Return (StrComp(txtOrderSymbol.Text, "SYM", vbTextCompare) = 0)

        ElseIf Not moTPOrder.OptionContract Is Nothing Then
          Return (StrComp(txtOrderSymbol.Text, OptionContractDescriptionShort(moTPOrder.OptionContract.Symbol, False), vbTextCompare) = 0)
        Else
          'The orders dataprovider may not be the same as the current pane' dataprovider. The symbols may differ in this case.
          Return (StrComp(txtOrderSymbol.Text, goGlobals.DisplaySymbol(moDP.Symbol), vbTextCompare) = 0)
        End If

      Else
        ' With no order loaded the answer is False; a caught exception also yields False, the
        ' default Boolean return value.
        Return (False)
      End If

    Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
      LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                              "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
    End Try
  End Function

  '  Public Properties
  Public Property DP() As DravoNo.CNSDPBase
    Get
      Dim sStack As String = String.Empty

      Try
        Return (moDP)

      Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
        LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
      End Try
    End Get
    Set(value As DravoNo.CNSDPBase)
      moDP = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns 0 before the first SetOrder and -1 after ResetDisable; Condition and Order follow the
  ''' same rule.
  ''' </summary>
  Public ReadOnly Property [Step]() As Integer
    Get
      Dim sStack As String = String.Empty

      Try
        Return (mnStep)

      Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
        LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
      End Try
    End Get
  End Property

  Public ReadOnly Property Condition() As Integer
    Get
      Dim sStack As String = String.Empty

      Try
        Return (mnCondition)

      Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
        LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
      End Try
    End Get
  End Property

  Public ReadOnly Property Order() As Integer
    Get
      Dim sStack As String = String.Empty

      Try
        Return (mnOrder)

      Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
        LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Exposes the live order object itself, so changes made through it bypass the form until the
  ''' next SetOrder.
  ''' </summary>
  Public ReadOnly Property TPOrder() As DravoNo.ITradePlanOrder
    Get
      Dim sStack As String = String.Empty

      Try
        Return (moTPOrder)

      Catch Ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack) = True
        LogError(Ex, Err.Number, Err.Description, String.Concat(Ex.StackTrace, vbNewLine, vbNewLine, _
                                                                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStack), False)
      End Try
    End Get
  End Property

  '  Private Methods
  Private Sub InitOrderTypes(ByVal nSymbolType As DravoNo.enuSymbolType)
    ' Item order follows the GetOrderTypes array, which the type handler and UpdateOrder index
    ' with SelectedIndex.
    Dim anOrderTypes() As DravoNo.IOrder.enuOrderType
    moOrderSupport.GetOrderTypes(nSymbolType, anOrderTypes)
    PopulateOrderTypes(anOrderTypes)
  End Sub

  ''' <summary>
  ''' An order type that the symbol type does not support is replaced by a market order before its
  ''' routes and time in force values are fetched.
  ''' </summary>
  Private Sub InitOrderParameters(ByVal nSymbolType As DravoNo.enuSymbolType, ByVal nOrderType As DravoNo.IOrder.enuOrderType)
    Dim anOrderActions() As DravoNo.IOrder.enuOrderAction
    Dim anOrderTIFs() As DravoNo.IOrder.enuTimeInForce
    Dim asOrderRoutes() As String

    ' Interrrogate Brokerage Layer for order type support, if necessary
    If moOrderSupport.IsOrderTypeSupported(nSymbolType, nOrderType) = False Then
      nOrderType = DravoNo.IOrder.enuOrderType.MarketOrder
    End If
    Dim bEnableAllOrNone As Boolean
    moOrderSupport.GetOrderTypeSupport(nSymbolType, nOrderType, anOrderActions, asOrderRoutes, anOrderTIFs, bEnableAllOrNone)

    ' Populate orderTIFs and orderRoutes combo boxes.
    PopulateOrderTIFs(anOrderTIFs)
    PopulateOrderRoutes(asOrderRoutes)
  End Sub

  ''' <summary>
  ''' Refills the type combo and keeps the earlier selection by text when it is still present after
  ''' index 0; otherwise it selects index 0. It expects at least one type, because selecting index 0
  ''' in an empty list throws.
  ''' </summary>
  Private Sub PopulateOrderTypes(ByVal anOrderTypes() As DravoNo.IOrder.enuOrderType)
    Dim nIndex As Integer
    Dim oSelected As Object

    oSelected = Nothing
    If cmbOrderTypes.SelectedIndex >= 0 Then
      oSelected = cmbOrderTypes.Items(cmbOrderTypes.SelectedIndex)
    End If

    cmbOrderTypes.Items.Clear()
    For nIndex = 0 To anOrderTypes.Length - 1
      cmbOrderTypes.Items.Add(OrderTypeToString(anOrderTypes(nIndex)))
    Next

    If oSelected IsNot Nothing AndAlso cmbOrderTypes.Items.IndexOf(oSelected) > 0 Then
      cmbOrderTypes.SelectedIndex = cmbOrderTypes.Items.IndexOf(oSelected)
    Else
      cmbOrderTypes.SelectedIndex = 0
    End If
  End Sub

  ''' <summary>
  ''' Same refill and keep rule as for the order types, applied to time in force values.
  ''' </summary>
  Private Sub PopulateOrderTIFs(ByVal anOrderTIFs() As DravoNo.IOrder.enuTimeInForce)
    Dim nIndex As Integer
    Dim oSelected As Object

    oSelected = Nothing
    If cmbOrderTIFs.SelectedIndex >= 0 Then
      oSelected = cmbOrderTIFs.Items(cmbOrderTIFs.SelectedIndex)
    End If

    cmbOrderTIFs.Items.Clear()
    For nIndex = 0 To anOrderTIFs.Length - 1
      cmbOrderTIFs.Items.Add(OrderTIFToString(anOrderTIFs(nIndex)))
    Next
    If oSelected IsNot Nothing AndAlso cmbOrderTIFs.Items.IndexOf(oSelected) > 0 Then
      cmbOrderTIFs.SelectedIndex = cmbOrderTIFs.Items.IndexOf(oSelected)
    Else
      cmbOrderTIFs.SelectedIndex = 0
    End If

  End Sub

  ''' <summary>
  ''' Selects the route saved under "Order Route"/"Default" in the brokerage settings, falling back
  ''' to the support object's DefaultRoute.
  ''' </summary>
  Private Sub PopulateOrderRoutes(ByVal asOrderRoutes() As String)
    Dim nIndex As Integer

    Dim oSettings As CIni
    Dim sRoute As String = ""

    oSettings = New CIni(BrokerageDBPath(), INITableName)
    sRoute = oSettings.LoadData("Order Route", "Default", moOrderSupport.DefaultRoute)
    oSettings.Dispose()

    cmbOrderRoutes.Items.Clear()
    For nIndex = 0 To asOrderRoutes.Length - 1
      cmbOrderRoutes.Items.Add(asOrderRoutes(nIndex))
    Next

    ' A nonzero Length converts to True; an empty saved route, or one the broker no longer lists,
    ' selects the first route.
    If sRoute.Length AndAlso cmbOrderRoutes.Items.Contains(sRoute) Then
      cmbOrderRoutes.SelectedIndex = cmbOrderRoutes.Items.IndexOf(sRoute)
    Else
      cmbOrderRoutes.SelectedIndex = 0
    End If
  End Sub

  ''' <summary>
  ''' Attaches or detaches the nine change handlers, which rely on this method rather than Handles
  ''' clauses. Calls must alternate, because two attaches in a row would run each handler twice per
  ''' change; every caller puts the attach in a Finally. Key, click and KeyDown handlers stay wired
  ''' through Handles.
  ''' </summary>
  Private Sub EnableUIEvents(ByVal bEnable As Boolean)
    If bEnable = True Then
      AddHandler txtOrderQuantity.TextChanged, AddressOf txtOrderQuantity_TextChanged
      AddHandler txtOrderLimitPrice.TextChanged, AddressOf txtOrderLimitPrice_TextChanged
      AddHandler txtOrderStopPrice.TextChanged, AddressOf txtOrderStopPrice_TextChanged

      AddHandler cmbOrderRoutes.SelectedIndexChanged, AddressOf cmbOrderRoutes_SelectedIndexChanged
      AddHandler cmbOrderTIFs.SelectedIndexChanged, AddressOf cmbOrderTIFs_SelectedIndexChanged
      AddHandler cmbOrderTypes.SelectedIndexChanged, AddressOf cmbOrderTypes_SelectedIndexChanged

      AddHandler optOrderBuy.CheckedChanged, AddressOf optOrderBuy_CheckedChanged
      AddHandler optOrderSell.CheckedChanged, AddressOf optOrderSell_CheckedChanged
      AddHandler chkOrderAllorNone.CheckedChanged, AddressOf chkOrderAllorNone_CheckedChanged

    Else
      RemoveHandler txtOrderQuantity.TextChanged, AddressOf txtOrderQuantity_TextChanged
      RemoveHandler txtOrderLimitPrice.TextChanged, AddressOf txtOrderLimitPrice_TextChanged
      RemoveHandler txtOrderStopPrice.TextChanged, AddressOf txtOrderStopPrice_TextChanged

      RemoveHandler cmbOrderRoutes.SelectedIndexChanged, AddressOf cmbOrderRoutes_SelectedIndexChanged
      RemoveHandler cmbOrderTIFs.SelectedIndexChanged, AddressOf cmbOrderTIFs_SelectedIndexChanged
      RemoveHandler cmbOrderTypes.SelectedIndexChanged, AddressOf cmbOrderTypes_SelectedIndexChanged

      RemoveHandler optOrderBuy.CheckedChanged, AddressOf optOrderBuy_CheckedChanged
      RemoveHandler optOrderSell.CheckedChanged, AddressOf optOrderSell_CheckedChanged
      RemoveHandler chkOrderAllorNone.CheckedChanged, AddressOf chkOrderAllorNone_CheckedChanged
    End If
  End Sub

  ''' <summary>
  ''' Buy shows lime green and sell shows tomato, with neutral when neither is checked; Refresh
  ''' repaints both buttons at once.
  ''' </summary>
  Private Sub UpdateActionColor()
    If optOrderBuy.Checked = True Then
      optOrderBuy.BackColor = System.Drawing.Color.LimeGreen
      optOrderSell.BackColor = System.Drawing.SystemColors.Control
    ElseIf optOrderSell.Checked = True Then
      optOrderBuy.BackColor = System.Drawing.SystemColors.Control
      optOrderSell.BackColor = System.Drawing.Color.Tomato
    Else
      optOrderBuy.BackColor = Drawing.SystemColors.Control
      optOrderSell.BackColor = Drawing.SystemColors.Control
    End If

    optOrderBuy.Refresh()
    optOrderSell.Refresh()
  End Sub

  ''' <summary>
  ''' Writes the whole form into the loaded order, in this order: submission state, class and option
  ''' settings, leg IDs, quantity percent, type, prices, time in force, route, action and leg
  ''' direction. It then updates the plan's long side when the first step changes direction, and
  ''' raises OnOrderUpdated.
  ''' </summary>
  Private Sub UpdateOrder()
    If moTPOrder Is Nothing Then Exit Sub

    ' Reset order submission
    moTPOrder.OrderSubmitted = False
    moTPOrder.OrderNumber = ""
    moTPOrder.OrderToken = ""

    Dim anOrderActions() As DravoNo.IOrder.enuOrderAction
    Dim anOrderTIFs() As DravoNo.IOrder.enuTimeInForce
    Dim anOrderTypes() As DravoNo.IOrder.enuOrderType
    Dim asOrderRoutes() As String
    Dim bAllOrNone As Boolean

    ' The class comes only from OptionContract: Call_ or Put when a contract is set, otherwise
    ' Equity. Stock, Short and EquityBuySell orders therefore become Equity on the first edit.
    If moTPOrder.OptionContract IsNot Nothing Then
      Dim bITM As Boolean
      Dim nExpiration As Integer
      Dim nOffsetAmount As Integer
      Dim bUseWeeklies As Boolean
      ' If GetGenericTradePlanSettings returns False, the order keeps its previous option
      ' settings.
      If GetGenericTradePlanSettings(moTPOrder.OptionContract, moDP, GetLastRec(moDP), bITM, nExpiration, nOffsetAmount, bUseWeeklies) Then
        moTPOrder.OptionITM = bITM
        moTPOrder.OptionRoll = 0
        moTPOrder.OptionExpiration = nExpiration
        moTPOrder.OptionOffsetAmount = nOffsetAmount
        moTPOrder.UseWeeklyOptions = bUseWeeklies
      End If

      If moTPOrder.OptionContract.Call Then
        moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Call_
      Else
        moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Put
      End If
    Else
      moTPOrder.OptionContract = Nothing
      moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Equity
    End If

    ' Leg IDs must be rebuilt after the class change and before LegID is read further down.
    moTradePlan.IdentifyLegs() 'reset the leg ID to handle/support the leg change on equity/option class change

    Dim nQuantity As Single
    Dim oCondition As DravoNo.ITradeCondition
    Dim oOptionContract As DravoNo.IOptionContract
    Dim nOldOrderAction As DravoNo.IOrder.enuOrderAction
    Dim nUnderlyerLegID As Integer
    Dim nQuantityPercent As Single
    Dim nOptionType As DravoNo.enuSymbolType
    Dim dPrice As Double
    Dim nTotalSpread As Single

    Dim sQuantity As String

    ' This fallback price is the option's previous close, or the last close otherwise, rounded to
    ' the tick size; note that the type handler seeds option prices from Last instead.
    If moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Call_ OrElse _
        moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Put Then
      Dim nLastRec As Integer = GetLastRec(moDP)
      Dim oOption As DravoNo.IOption
      oOption = moTPOrder.GetOptionContract(moDP, nLastRec)

      If oOption IsNot Nothing Then
        oOptionContract = moDP.OptionData.GetOptionContract(oOption.Symbol)
        dPrice = oOptionContract.PrevClose
      End If
    Else
      dPrice = moDP.Close(GetLastRec(moDP))
    End If
    dPrice = RoundPrice(dPrice, moDP.TickSize)

    '  Skip percent calculations for a zero initial quantity to avoid a divide by zero fault.
    sQuantity = txtOrderQuantity.Text
    ' Text that does not parse counts as 0.
    nQuantity = TIIf(Single.TryParse(sQuantity, Nothing), txtOrderQuantity.Text, "0")

    If moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Put OrElse moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Call_ Then
      If moTPOrder.OptionContract IsNot Nothing Then
        ' Box quantities for options are in contracts, so they become underlying units here; for
        ' example, 2 contracts with a unit of 100 are 200.
        nQuantity *= moTPOrder.OptionContract.Unit
      Else
        nQuantity *= 100
      End If
    End If

    ' With an initial quantity of 0 the percent stays 0. Otherwise the percent is raised in 0.01
    ' steps until percent/100 × initial reaches the typed quantity. For example, 100 of 300 gives
    ' 33.333…; if Single rounding brings that back as just under 100, one more step makes it
    ' 100.03, so SetOrder's Fix returns 100 again.
    If moTradePlan.InitialQuantity <> 0 Then
      '  Implement the 'fudge factor', increment quantity percent until rounding
      '  rules produce the proper quantity based on quantity percent.
      nQuantityPercent = nQuantity / moTradePlan.InitialQuantity * 100
      nTotalSpread = nQuantityPercent / 100 * moTradePlan.InitialQuantity
      Do While nTotalSpread < nQuantity
        nQuantityPercent += 0.01F
        nTotalSpread = nQuantityPercent / 100 * moTradePlan.InitialQuantity
      Loop
    End If
    moTPOrder.QuantityPercent = nQuantityPercent

    ' Set orderType, order TIF
    If moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Equity Then
      ' Only Equity uses the data provider's symbol type; after the class step above, every other
      ' order here is a call or put.
      nOptionType = moDP.SymbolType
    Else
      nOptionType = DravoNo.enuSymbolType.OptionContract
    End If

    moOrderSupport.GetOrderTypes(nOptionType, anOrderTypes)
    ' The combo must have been filled for this same symbol type, or the index points into the
    ' wrong array or past its end.
    moTPOrder.OrderType = anOrderTypes(cmbOrderTypes.SelectedIndex)

    moOrderSupport.GetOrderTypeSupport(nOptionType, moTPOrder.OrderType, anOrderActions, asOrderRoutes, anOrderTIFs, bAllOrNone)

    If IsLimitOrder(moTPOrder.OrderType) Then
      ' The box holds the price (unit NotApplicable) once it was typed or set here; an offset in
      ' another unit (a template's points below the close) stays. If the box does not parse, the
      ' current rounded price is stored instead.
      If moTPOrder.LimitOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable Then moTPOrder.LimitOffset = TIIf(Double.TryParse(txtOrderLimitPrice.Text, Nothing), txtOrderLimitPrice.Text, dPrice.ToString)
    Else
      ' Order types that take no limit price have their limit offset cleared to 0.
      moTPOrder.LimitOffset = 0
    End If

    If IsStopOrder(moTPOrder.OrderType) Then
      ' Same rule as the limit price: an absolute stop takes the box value, or the rounded price
      ' when the box does not parse, and types without a stop get 0.
      If moTPOrder.StopOffsetUnit = DravoNo.IOrder.enuOffsetUnit.NotApplicable Then moTPOrder.StopOffset = TIIf(Double.TryParse(txtOrderStopPrice.Text, Nothing), txtOrderStopPrice.Text, dPrice.ToString)
    Else
      moTPOrder.StopOffset = 0
    End If

    ' These indexes rely on InitOrderParameters having filled the combos from GetOrderTypeSupport
    ' for the same symbol type and order type.
    moTPOrder.OrderTIF = anOrderTIFs(cmbOrderTIFs.SelectedIndex)
    moTPOrder.OrderRoute = asOrderRoutes(cmbOrderRoutes.SelectedIndex)
    moTPOrder.AllorNone = chkOrderAllorNone.Checked
    ' The old action is kept to detect a direction change on the first step below.
    nOldOrderAction = moTPOrder.OrderAction
    ' With neither button checked, the order keeps its previous action.
    If optOrderBuy.Checked = True Then
      moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.Buy
    ElseIf optOrderSell.Checked = True Then
      moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.Sell
    End If

    moTradePlan.SetLegDirection(moTPOrder.OrderAction, mnStep, mnCondition, mnOrder)

    oCondition = moTradePlan.Steps(mnStep).Conditions(mnCondition)
    nUnderlyerLegID = moTradePlan.UnderlyerLegID()
    ' A first-step direction change on the underlyer leg sets the plan's long side from the
    ' expected quantity at the condition's next step, or from the action when that quantity is 0.
    ' When step 0 has no underlyer leg, a bought call or a sold put makes the plan long.
    If mnStep = 0 AndAlso nOldOrderAction <> moTPOrder.OrderAction AndAlso _
        nUnderlyerLegID = moTPOrder.LegID Then

      nQuantity = moTradePlan.GetExpectedLegQuantity(moTPOrder.LegID, oCondition.NextStep)

      'Set the direction
      If nQuantity <> 0 Then
        moTradePlan.LongSide = nQuantity > 0
      Else
        'The quantity will be computed later on at runtime, set it based on current input boolean
        moTradePlan.LongSide = moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.Buy OrElse moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.BuyToCover
      End If
    ElseIf (mnStep = 0) AndAlso (nUnderlyerLegID < 0) Then
      ' there is no equity leg yet the order is an option and
      ' only one option leg is allowed initially
      If moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Call_ Then
        'Set the direction
        moTradePlan.LongSide = moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.Buy OrElse moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.BuyToCover
      ElseIf moTPOrder.OrderClass = DravoNo.IOrder.enuOrderClass.Put Then
        'Set the direction
        moTradePlan.LongSide = moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.Sell OrElse moTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.SellShort
      End If
    End If

    ' Set Enable/Disable Controls
    txtOrderLimitPrice.Enabled = Not (HasVirtualDependent(oCondition) OrElse Not IsLimitOrder(moTPOrder.OrderType))
    ' Uses the same enable rule as SetOrder, reapplied because the order type may have changed.
    txtOrderStopPrice.Enabled = Not (HasVirtualDependent(oCondition) OrElse Not IsStopOrder(moTPOrder.OrderType))

    ' Listeners receive fresh index arguments on every write.
    RaiseEvent OnOrderUpdated(Me, New CEventArgs With {.StepIndex = mnStep, .ConditionIndex = mnCondition, .OrderIndex = mnOrder})
  End Sub
End Class
