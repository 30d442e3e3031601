' Trade-basket dialog that shows one order row per symbol in an order-grid control and hands the
' user's confirmed basket to its owner through events. Init must run first: it stores the symbol
' arrays, builds the rows for either a new-trade or a close-positions basket, adjusts the layout
' and starts a half-second timer. Each tick refreshes prices and recomputes quantities from the
' allocation settings, which are checked silently by ValidData. When the control raises its submit
' event, trade mode validates loudly, saves the settings to the ini and raises OnSubmitOrders.
' Close mode only sets DialogResult to OK, and GetTradesToClose then reads the control's
' selection.
Option Explicit On
Imports DravoNo
Imports VTUtility100
Imports VTProcess100
Imports EvveRen

Public Class frmTradeBasket

    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Raised first thing in FormClosing, before the timer is stopped, so the owner learns of the
    ''' close whatever started it.
    ''' </summary>
    Friend Event OnTradeBasketFormClosing(ByVal sender As frmTradeBasket)
    ''' <summary>
    ''' sInvestmentMethod receives a variable name such as "BasketPercBP", not the enum value.
    ''' fInvestmentValue is the number typed for the chosen method.
    ''' </summary>
    Friend Event OnSubmitOrders(ByVal sID As String, ByVal colTrades As SortedList(Of String, TypeThrottleTrade), ByVal sTradePlan As String, ByVal sInvestmentMethod As String, ByVal fInvestmentValue As Single)
    ''' <summary>
    ''' Passes chart requests from the order control straight through to the owner.
    ''' </summary>
    Friend Event OnChartSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Private msGroup As String
    ''' <summary>
    ''' Parallel arrays as passed to Init: the same index refers to the same symbol in all four.
    ''' </summary>
    Private masSymbol() As String
    Private masCountry() As String
    Private masExchange() As String
    Private manSymbolType() As enuSymbolType

    ''' <summary>
    ''' Created with the form and placed into pnlctlBasketOrders by InitializeNSComponents; Init,
    ''' the timer and the option handlers all drive it.
    ''' </summary>
    Private WithEvents ctlBasketTrades As New ctlThrottleOrders
    ''' <summary>
    ''' Created in Init with a 500 ms interval and disposed in FormClosing; it stays Nothing if Init
    ''' never reaches that point.
    ''' </summary>
    Private WithEvents moTradeTimer As Timer
    ''' <summary>
    ''' True when the dialog was opened to close positions; the submit handler then skips validation
    ''' and the OnSubmitOrders event.
    ''' </summary>
    Private mbCloseTrades As Boolean

    ''' <summary>
    ''' Fills the panel with the order control so the control resizes with the panel, including in
    ''' compact mode.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        ctlBasketTrades.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
        ctlBasketTrades.Dock = DockStyle.Fill
        ctlBasketTrades.Parent = pnlctlBasketOrders
    End Sub

    Private Sub frmTradeBasket_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Const sPROC As String = "frmTradeBasket_FormClosing"
        Dim sNativeError As String = String.Empty

        Try
            RaiseEvent OnTradeBasketFormClosing(Me)
            ' The timer only exists once Init has got past building the rows, so the Nothing check
            ' covers a form closed before that.
            If moTradeTimer IsNot Nothing Then
                moTradeTimer.Stop()
                moTradeTimer.Dispose()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' The four symbol arrays and asName are read at the same index, so each must be at least as
    ''' long as asSymbol. Returns True when at least one row starts selected. It also returns False,
    ''' the function's default, when an exception is caught and logged.
    ''' </summary>
    Public Function Init(ByVal bBasket As Boolean, ByVal oDataManager As IDataManager, ByVal sGroup As String, _
                         ByVal asSymbol() As String, ByVal asCountry() As String, ByVal asExchange() As String, _
                         ByVal anSymbolType() As enuSymbolType, ByVal asName() As String, _
                         ByVal bClose As Boolean, ByVal oOTUtility As IOTUtility) As Boolean
        Const sPROC As String = "Init"

        Dim sNativeError As String = String.Empty
        Dim nButtonHeight As Integer
        Dim nOrigHeight As Integer
        Dim bHasOpenPos() As Boolean
        Dim bAnyOpenPos As Boolean
        Dim bAnySelected As Boolean
        Dim colBasket As SortedList(Of String, TypeThrottleTrade)

        Try
            nOrigHeight = fraAllocationMethod.Bottom + 20

            colBasket = New SortedList(Of String, TypeThrottleTrade)

            ' The caption begins with "Close" or "Trade", and sGroup always ends it.
            Me.Text = IIf(bClose, "Close", "Trade") & TIIf(bBasket, " Basket - ", " ") & sGroup
            msGroup = sGroup
            masSymbol = asSymbol
            masCountry = asCountry
            masExchange = asExchange
            manSymbolType = anSymbolType
            mbCloseTrades = bClose

            Dim sDefaultAccount As String
            Dim sDefaultBroker As String

            sDefaultBroker = goBrokerManager.DefaultBroker.Broker
            sDefaultAccount = goBrokerManager.DefaultBroker.DefaultAccount.AccountName

            ' Plan names are reloaded on each Init, and "(None)" is added only when the manager
            ' does not already supply it, so it never appears twice.
            cmbTradeplan.Items.Clear()
            cmbTradeplan.Items.AddRange(goBrokerManager.TradePlanManager.TemplateNames().ToArray)
            If Not cmbTradeplan.Items.Contains("(None)") Then
                cmbTradeplan.Items.Add("(None)")
            End If
            ' Clears the selection before LoadValues sets Text. Unless the saved name matches an
            ' item, SelectedIndex stays -1 and the non-silent ValidData asks for a plan.
            cmbTradeplan.SelectedIndex = -1

            LoadValues()

            Dim oIni As CIni
            oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            ' The order control reads its own settings from this ini table, which is disposed
            ' right after Initialize. The last argument tells the control whether this is a close
            ' basket.
            ctlBasketTrades.Initialize(oIni, sDefaultBroker, sDefaultAccount, oDataManager, True, bClose)
            oIni.Dispose()
            oIni = Nothing

            ' One flag per symbol, marking whether the default account already holds a position in
            ' it.
            ReDim bHasOpenPos(asSymbol.Length - 1)

            Dim sKey As String
            Dim nIdx As Integer
            Dim oTrade As TypeThrottleTrade
            Dim oPosMgr As IPositionManager
            Dim oSymbol As tSymbol
            Dim oINSSymbol As INSSymbol = Nothing

            ' Each row uses the default broker and account. The key combines broker, account,
            ' symbol, country, exchange and type, so SortedList.Add throws ArgumentException if
            ' the same symbol appears twice.
            For nIdx = 0 To asSymbol.Length - 1
                ' oTrade and oSymbol are reset so that no field set for the previous symbol
                ' carries over.
                oTrade = Nothing
                oSymbol = Nothing
                oSymbol.sSymbol = asSymbol(nIdx)
                oSymbol.sCountry = asCountry(nIdx)
                oSymbol.sExchange = asExchange(nIdx)
                oSymbol.nSymbolType = anSymbolType(nIdx)
                oSymbol.sName = asName(nIdx)
                oSymbol.sGroup = sGroup
                oTrade.oSymbol = oSymbol
                ' Margin is copied only when symbol info comes back non-Nothing; otherwise the row
                ' keeps whatever margin value oTrade already holds.
                Call oOTUtility.GetSymbolInfo(asSymbol(nIdx), asCountry(nIdx), oINSSymbol)
                If oINSSymbol IsNot Nothing Then oTrade.dMargin = oINSSymbol.Margin
                oTrade.sAccount = sDefaultAccount
                oTrade.sBroker = sDefaultBroker
                sKey = CTradePlanUtils.CreateKey(sDefaultBroker, sDefaultAccount, oSymbol.sSymbol, oSymbol.sCountry, oSymbol.sExchange, oSymbol.nSymbolType)
                ' The same account and symbol fields are used for this lookup and, in close mode,
                ' for fetching the position.
                bHasOpenPos(nIdx) = goBrokerManager.DefaultBroker.OpenPositionCollection.ContainsPosition(sDefaultAccount, asSymbol(nIdx), asCountry(nIdx), asExchange(nIdx), anSymbolType(nIdx))

                ' In close mode a row is added only when a position exists and the position
                ' manager holds exactly one entry. Symbols without a position, or with several,
                ' are left out of the basket entirely.
                If bClose Then
                    oTrade.bTrade = bHasOpenPos(nIdx)
                    If bHasOpenPos(nIdx) Then
                        oPosMgr = goBrokerManager.DefaultBroker.OpenPositionCollection.Position(sDefaultAccount, asSymbol(nIdx), asCountry(nIdx), asExchange(nIdx), anSymbolType(nIdx))
                        If oPosMgr.NumPositions = 1 Then
                            ' The quantity is the absolute closeable amount and the side comes
                            ' from its sign. For example, a closeable quantity of -200 gives
                            ' nQuantity 200 with bLong False, and +150 gives 150 with bLong True.
                            oTrade.nQuantity = CInt(Math.Abs(oPosMgr.Positions(0).CloseableQuantity))
                            oTrade.bLong = (oPosMgr.Positions(0).CloseableQuantity > 0)
                            colBasket.Add(sKey, oTrade)
                            bAnySelected = True
                        End If
                    End If
                Else
                    ' In trade mode every symbol gets a row, but only symbols without an open
                    ' position start ticked. bAnySelected becomes True as soon as one such symbol
                    ' is seen.
                    oTrade.bTrade = Not bHasOpenPos(nIdx)
                    colBasket.Add(sKey, oTrade)
                    bAnySelected = bAnySelected OrElse Not bHasOpenPos(nIdx)
                End If
            Next

            ' The whole basket is handed over at once, after the loop.
            ctlBasketTrades.AddOrders(colBasket)

            ' Started only after the rows exist, so the first tick already has orders to price.
            moTradeTimer = New Timer With {.Interval = 500, .Enabled = True}

            lblTradeplan.Visible = Not bClose
            cmbTradeplan.Visible = Not bClose
            optLong.Visible = Not bClose
            optShort.Visible = Not bClose
            fraAllocationMethod.Visible = Not bClose

            ' In close mode the hidden allocation frame leaves a gap. The panel moves up by the
            ' frame height plus 30 and grows by the same amount, and the form shrinks by it. For a
            ' 120-pixel frame that is 150 pixels.
            If bClose Then
                nButtonHeight = fraAllocationMethod.Height + 30
                pnlctlBasketOrders.Top -= nButtonHeight
                pnlctlBasketOrders.Height += nButtonHeight
                Me.Height -= nButtonHeight
            End If

            ' Tells the caller whether anything was preselected, for example so it can skip
            ' showing an empty close dialog.
            Return bAnySelected

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, False)
        End Try
    End Function

    ''' <summary>
    ''' The defaults here apply when the ini has no saved value: 10 for both percents, 1000 for both
    ''' dollar amounts, increments of 10 and plan "(None)".
    ''' </summary>
    Private Sub LoadValues()
        txtPercentPerBasket.Text = goGlobals.goIni.LoadData("BasketTrading", "PercBPPerBasket", 10.0).ToString
        txtDollarPerBasket.Text = goGlobals.goIni.LoadData("BasketTrading", "DollarPerBasket", 1000).ToString
        txtDollarPerSymbol.Text = goGlobals.goIni.LoadData("BasketTrading", "DollarPerSymbol", 1000).ToString
        txtPercentPerSymbol.Text = goGlobals.goIni.LoadData("BasketTrading", "PercBPPerSymbol", 10.0).ToString
        Dim nInvestmentMethod As ITradePlanManager.enuInvestmentMethod
        ' An uninitialised enum is passed as the default, so a missing setting yields the enum's
        ' zero value. The Select then checks the matching option, or none if no case matches.
        nInvestmentMethod = goGlobals.goIni.LoadData("BasketTrading", "AllocationMethod", nInvestmentMethod)
        Select Case nInvestmentMethod
            Case ITradePlanManager.enuInvestmentMethod.PercentOfBPPerBasket
                optPercentPerBasket.Checked = True
            Case ITradePlanManager.enuInvestmentMethod.DollarAmountPerBasket
                optDollarPerBasket.Checked = True
            Case ITradePlanManager.enuInvestmentMethod.DollarAmountPerSymbol
                optDollarPerSymbol.Checked = True
            Case ITradePlanManager.enuInvestmentMethod.PercentOfBPPerSymbol
                optPercentPerSymbol.Checked = True
        End Select
        chkRoundTo.Checked = goGlobals.goIni.LoadData("BasketTrading", "UseTradeInIncrements", chkRoundTo.Checked)
        txtRoundTo.Text = goGlobals.goIni.LoadData("BasketTrading", "TradeInIncrements", 10).ToString
        cmbTradeplan.Text = goGlobals.goIni.LoadData("BasketTrading", "TradePlan", "(None)")

        ' Direction is never restored from the ini. The user must pick Long or Short each time,
        ' and ValidData fails until they do.
        optLong.Checked = False
        optShort.Checked = False
    End Sub

    ''' <summary>
    ''' Each text value is saved only when IsNumeric accepts it, so bad entries leave the previous
    ''' saved value in place.
    ''' </summary>
    Private Sub SaveValues()
        If IsNumeric(txtPercentPerBasket.Text) Then goGlobals.goIni.SaveData("BasketTrading", "PercBPPerBasket", CSng(txtPercentPerBasket.Text))
        If IsNumeric(txtDollarPerBasket.Text) Then goGlobals.goIni.SaveData("BasketTrading", "DollarPerBasket", CSng(txtDollarPerBasket.Text))
        If IsNumeric(txtDollarPerSymbol.Text) Then goGlobals.goIni.SaveData("BasketTrading", "DollarPerSymbol", CSng(txtDollarPerSymbol.Text))
        If IsNumeric(txtPercentPerSymbol.Text) Then goGlobals.goIni.SaveData("BasketTrading", "PercBPPerSymbol", CSng(txtPercentPerSymbol.Text))

        Dim nInvestmentMethod As ITradePlanManager.enuInvestmentMethod
        ' Select Case True takes the first checked option. If none is checked, the enum keeps its
        ' zero value and that is what gets saved.
        Select Case True
            Case optPercentPerBasket.Checked
                nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.PercentOfBPPerBasket
            Case optDollarPerBasket.Checked
                nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.DollarAmountPerBasket
            Case optDollarPerSymbol.Checked
                nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.DollarAmountPerSymbol
            Case optPercentPerSymbol.Checked
                nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.PercentOfBPPerSymbol
        End Select
        goGlobals.goIni.SaveData("BasketTrading", "AllocationMethod", nInvestmentMethod)

        goGlobals.goIni.SaveData("BasketTrading", "UseTradeInIncrements", chkRoundTo.Checked)
        If IsNumeric(txtRoundTo.Text) Then goGlobals.goIni.SaveData("BasketTrading", "TradeInIncrements", CInt(txtRoundTo.Text))
        goGlobals.goIni.SaveData("BasketTrading", "TradePlan", cmbTradeplan.Text)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: direction, then method and value, then rounding, then trade
    ''' plan. The first failure returns False, so later ByRef outputs stay as the caller passed
    ''' them, and nRoundTo is set only when rounding is on. bSilent suppresses the message boxes for
    ''' the timer's repeated checks.
    ''' </summary>
    Private Function ValidData(ByRef nInvestmentMethod As ITradePlanManager.enuInvestmentMethod, _
                               ByRef fValue As Single, ByRef nRoundTo As Integer, _
                               ByVal bSilent As Boolean) As Boolean
        If optLong.Checked = False AndAlso optShort.Checked = False Then
            If Not bSilent Then MsgBox("Select Long or Short", MsgBoxStyle.OkOnly, "Select Direction")
            Return False
        End If

        ' Whichever option is checked decides nInvestmentMethod before its text is tested, so the
        ' method is reported even when the value is then rejected.
        If optPercentPerBasket.Checked Then
            nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.PercentOfBPPerBasket
            If Not IsNumeric(txtPercentPerBasket.Text) Then
                If Not bSilent Then MsgBox("Percent of BP to Invest needs to be a numeric value.", MsgBoxStyle.OkOnly, "Invalid Percent Of BP")
                Return False
            Else
                fValue = CSng(txtPercentPerBasket.Text)
                ' Per basket, a percent must lie in (0, 100]. For example, "0" and "150" both
                ' fail, while "100" passes.
                If fValue <= 0 Then
                    If Not bSilent Then MsgBox("Percent of BP to Invest needs to be a positive value.", MsgBoxStyle.OkOnly, "Invalid Percent Of BP")
                    Return False
                ElseIf fValue > 100 Then
                    If Not bSilent Then MsgBox("Percent of BP to Invest needs to be between 0 and 100.", MsgBoxStyle.OkOnly, "Invalid Percent Of BP")
                    Return False
                End If
            End If
        ElseIf optDollarPerBasket.Checked Then
            nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.DollarAmountPerBasket
            If Not IsNumeric(txtDollarPerBasket.Text) Then
                If Not bSilent Then MsgBox("Dollar Amount per Basket needs to be a numeric value.", MsgBoxStyle.OkOnly, "Invalid Dollar Amount")
                Return False
            Else
                fValue = CSng(txtDollarPerBasket.Text)
                If fValue <= 0 Then
                    If Not bSilent Then MsgBox("Dollar Amount per Basket needs to be a positive value.", MsgBoxStyle.OkOnly, "Invalid Dollar Amount")
                    Return False
                End If
            End If
        ElseIf optDollarPerSymbol.Checked Then
            nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.DollarAmountPerSymbol
            If Not IsNumeric(txtDollarPerSymbol.Text) Then
                If Not bSilent Then MsgBox("Dollar Amount per Basket needs to be a numeric value.", MsgBoxStyle.OkOnly, "Invalid Dollar Amount")
                Return False
            Else
                fValue = CSng(txtDollarPerSymbol.Text)
                If fValue <= 0 Then
                    If Not bSilent Then MsgBox("Dollar Amount per Basket needs to be a positive value.", MsgBoxStyle.OkOnly, "Invalid Dollar Amount")
                    Return False
                End If
            End If
        ElseIf optPercentPerSymbol.Checked Then
            nInvestmentMethod = ITradePlanManager.enuInvestmentMethod.PercentOfBPPerSymbol
            If Not IsNumeric(txtPercentPerSymbol.Text) Then
                If Not bSilent Then MsgBox("Percent of BP to Invest needs to be a numeric value.", MsgBoxStyle.OkOnly, "Invalid Percent Of BP")
                Return False
            Else
                fValue = CSng(txtPercentPerSymbol.Text)
                If fValue <= 0 Then
                    If Not bSilent Then MsgBox("Percent of BP to Invest needs to be a positive value.", MsgBoxStyle.OkOnly, "Invalid Percent Of BP")
                    Return False
                End If
            End If
        Else
            If Not bSilent Then MsgBox("Select investment calculation method.", MsgBoxStyle.OkOnly, "No method selected")
            Return False
        End If

        ' Rounding is checked only when chkRoundTo is ticked; otherwise txtRoundTo may hold
        ' anything.
        If chkRoundTo.Checked Then
            If Not IsNumeric(txtRoundTo.Text) Then
                If Not bSilent Then MsgBox("Trade in Increments of needs to be a numeric value.", MsgBoxStyle.OkOnly, "Invalid Round To")
                Return False
            Else
                ' CInt rounds half to even, so "2.5" gives 2 and "0.4" gives 0. A result of 0 is
                ' then rejected by the positive check below.
                nRoundTo = CInt(txtRoundTo.Text)
                If nRoundTo <= 0 Then
                    If Not bSilent Then MsgBox("Trade in Increments of needs to be a positive value.", MsgBoxStyle.OkOnly, "Invalid Round To")
                    Return False
                End If
            End If
        End If

        ' The plan check applies only when not silent. The timer can therefore compute quantities
        ' before a plan is chosen, but submitting requires one.
        If cmbTradeplan.SelectedIndex = -1 AndAlso Not bSilent Then
            MsgBox("Select the tradeplan to trade", MsgBoxStyle.OkOnly, "Select Tradeplan")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Pass-through to the order control, which fills the four ByRef arrays with the rows chosen
    ''' for closing.
    ''' </summary>
    Friend Sub GetTradesToClose(ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType)
        ctlBasketTrades.GetTradesToClose(asSymbol, asCountry, asExchange, anSymbolType)
    End Sub

    Protected Overrides Sub TranslateForm()
        optShort.Text = TL("SHORT")
        optLong.Text = TL("LONG")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>
    ''' Recomputes quantities twice a second from live prices and the current settings. Invalid
    ''' settings pass zero as the investment value rather than skipping the update.
    ''' </summary>
    Private Sub moTradeTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTradeTimer.Tick
        Const sPROC As String = "moTradeTimer_Tick"

        Dim sNativeError As String = String.Empty
        Dim fInvestmentValue As Single
        Dim nRoundTo As Integer
        Dim nInvestmentMethod As ITradePlanManager.enuInvestmentMethod

        Try
            ' A hidden form, for example one whose owner has not yet shown it, does no price or
            ' quantity work.
            If Not Me.Visible Then Exit Sub

            ctlBasketTrades.UpdateLastPrices()
            ' A silent check is used because this runs every 500 ms and must never show a message
            ' box.
            If Not ValidData(nInvestmentMethod, fInvestmentValue, nRoundTo, True) Then fInvestmentValue = 0
            ctlBasketTrades.UpdateQuantities(nInvestmentMethod, fInvestmentValue, chkRoundTo.Checked, nRoundTo)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    Private Sub ctlThrottleOrders_OnChartSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Handles ctlBasketTrades.OnChartSymbol
        Const sPROC As String = "ctlThrottleOrders_OnChartSymbol"
        Dim sNativeError As String = String.Empty

        Try
            RaiseEvent OnChartSymbol(sSymbol, sCountry, sExchange, nSymbolType)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' The control raises this when the user submits. Validation happens here, so a rejected entry
    ''' leaves the form open with the message shown.
    ''' </summary>
    Private Sub ctlThrottleOrders_OnSubmitOrders(ByVal colTrades As System.Collections.Generic.SortedList(Of String, TypeThrottleTrade), ByVal bCloseTrades As Boolean) Handles ctlBasketTrades.OnSubmitOrders
        Const sPROC As String = "ctlThrottleOrders_OnSubmitOrders"

        Dim sNativeError As String = String.Empty
        Dim sInvestmentVariable As String
        Dim sTradePlanName As String = ""
        Dim fInvestmentValue As Single
        Dim fInvestmentMethod As ITradePlanManager.enuInvestmentMethod
        Dim nRoundTo As Integer

        Try
            ' Close mode skips validation, saving and OnSubmitOrders. It only sets the dialog
            ' result and closes.
            If Not mbCloseTrades Then
                If Not ValidData(fInvestmentMethod, fInvestmentValue, nRoundTo, False) Then Exit Sub

                SaveValues()

                ' The value is read again from the text box ValidData already accepted, and each
                ' method is mapped to the variable name that OnSubmitOrders passes on. Case Else
                ' cannot occur after a successful ValidData, because ValidData fails when no
                ' method is checked.
                Select Case True
                    Case optPercentPerBasket.Checked
                        sInvestmentVariable = "BasketPercBP"
                        fInvestmentValue = CSng(txtPercentPerBasket.Text)
                    Case optDollarPerBasket.Checked
                        sInvestmentVariable = "BasketDollarAmount"
                        fInvestmentValue = CSng(txtDollarPerBasket.Text)
                    Case optDollarPerSymbol.Checked
                        sInvestmentVariable = "SymbolDollarAmount"
                        fInvestmentValue = CSng(txtDollarPerSymbol.Text)
                    Case optPercentPerSymbol.Checked
                        sInvestmentVariable = "SymbolPercBP"
                        fInvestmentValue = CSng(txtPercentPerSymbol.Text)
                    Case Else
                        Throw New ArgumentException("Invalid investment method")
                End Select

                ' After a non-silent ValidData a plan is always selected, so this guard is kept
                ' only in case that ordering changes.
                If cmbTradeplan.SelectedIndex >= 0 Then
                    sTradePlanName = cmbTradeplan.SelectedItem.ToString
                End If

                RaiseEvent OnSubmitOrders(msGroup, colTrades, sTradePlanName, sInvestmentVariable, fInvestmentValue)

            End If

            ' DialogResult is set before Close, so the owner sees OK in both modes. Closing raises
            ' FormClosing, which notifies the owner and disposes the timer.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            'we're done, close the form
            Me.Close()

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Const sPROC As String = "cmdCancel_Click"
        Dim sNativeError As String = String.Empty

        Try
            Me.Close()
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    Private Sub chkStayOnTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStayOnTop.CheckStateChanged
        Const sPROC As String = "chkStayOnTop_CheckedChanged"

        Dim sNativeError As String = String.Empty

        Try
            Me.TopMost = chkStayOnTop.Checked

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Layout values captured when compact mode is switched on and written back when it is switched
    ''' off.
    ''' </summary>
    Dim mMinSize As Size
    Dim mFormColor As Color
    Dim mFormSize As Size
    Dim mSubPanelSize As Size
    Dim mSubPanelTop As Integer
    Dim mCompactLeft As Integer
    Dim mStayOnTopLeft As Integer

    ''' <summary>
    ''' Hides the plan, direction and allocation controls and shrinks the form around the order
    ''' grid. It restores the saved layout when unchecked.
    ''' </summary>
    Private Sub chkCompact_CheckedChanged(sender As Object, e As EventArgs) Handles chkCompact.CheckedChanged
        Const sPROC As String = "chkCompact_CheckedChanged"
        Dim sNativeError As String = String.Empty

        Try
            lblTradeplan.Visible = Not chkCompact.Checked
            cmbTradeplan.Visible = Not chkCompact.Checked
            optShort.Visible = Not chkCompact.Checked
            optLong.Visible = Not chkCompact.Checked
            fraAllocationMethod.Visible = Not chkCompact.Checked

            ' Sizes, colour and checkbox positions are saved before anything changes, because the
            ' restore branch writes exactly these values back.
            If chkCompact.Checked Then
                mMinSize = Me.MinimumSize
                Me.MinimumSize = New Size(50, 50)
                mFormColor = Me.BackColor
                ' In compact mode the form background takes the highlight colour of the chosen
                ' direction, so Long or Short stays visible while the option buttons are hidden.
                ' With neither chosen, it uses optShort's colour.
                Me.BackColor = IIf(optLong.Checked, optLong.BackColor, optShort.BackColor)
                mFormSize = Me.ClientSize
                mSubPanelSize = pnlctlBasketOrders.Size
                mSubPanelTop = pnlctlBasketOrders.Top
                mCompactLeft = chkCompact.Left
                mStayOnTopLeft = chkStayOnTop.Left

                ctlBasketTrades.CompactDisplay(True)

                ' The client area follows the compact grid, trimmed by 150 pixels in width.
                Me.ClientSize = New Size(ctlBasketTrades.Width - 150, ctlBasketTrades.Height)
                chkCompact.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
                chkStayOnTop.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom

                chkCompact.Left = pnlctlBasketOrders.Left
                chkStayOnTop.Left = chkCompact.Left + chkCompact.Width + 5
                pnlctlBasketOrders.Dock = DockStyle.Fill
            Else
                ' Docking is turned off before Top and Size are restored, because a filled dock
                ' would override them.
                Me.BackColor = mFormColor
                Me.MinimumSize = mMinSize
                Me.ClientSize = mFormSize
                pnlctlBasketOrders.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                pnlctlBasketOrders.Dock = DockStyle.None
                pnlctlBasketOrders.Top = mSubPanelTop
                pnlctlBasketOrders.Size = mSubPanelSize

                ctlBasketTrades.CompactDisplay(False)

                chkCompact.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
                chkStayOnTop.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom

                chkCompact.Left = mCompactLeft
                chkStayOnTop.Left = mStayOnTopLeft
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' One handler for all four method options enables only the text box of the method now checked.
    ''' A rejected value in a disabled box therefore does not matter unless its option is checked.
    ''' </summary>
    Private Sub optPercBP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optPercentPerBasket.CheckedChanged, optDollarPerBasket.CheckedChanged, optPercentPerSymbol.CheckedChanged, optDollarPerSymbol.CheckedChanged
        Const sPROC As String = "optPercBP_CheckedChanged"

        Dim sNativeError As String = String.Empty
        Try
            txtPercentPerBasket.Enabled = optPercentPerBasket.Checked
            txtPercentPerSymbol.Enabled = optPercentPerSymbol.Checked
            txtDollarPerBasket.Enabled = optDollarPerBasket.Checked
            txtDollarPerSymbol.Enabled = optDollarPerSymbol.Checked

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both options, so it runs once for the button being cleared and once for the one
    ''' being set. The control receives the direction each time.
    ''' </summary>
    Private Sub optShort_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optShort.CheckedChanged, optLong.CheckedChanged
        Const sPROC As String = "optShort_CheckedChanged"

        Dim sNativeError As String = String.Empty

        Try
            ' The control is told True only for Long. With neither option checked it receives
            ' False, the same value as Short.
            ctlBasketTrades.SetDirection(optLong.Checked)

            ' The chosen side gets a light red (Short) or light green (Long) highlight, and the
            ' other side takes the form's background colour.
            If optShort.Checked Then
                optShort.BackColor = Color.FromArgb(255, 255, 128, 128)
                optLong.BackColor = Me.BackColor
            ElseIf optLong.Checked Then
                optShort.BackColor = Me.BackColor
                optLong.BackColor = Color.FromArgb(255, 128, 255, 128)
            Else
                optShort.BackColor = Me.BackColor
                optLong.BackColor = Me.BackColor
            End If

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeError)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeError, True)
        End Try
    End Sub

End Class
