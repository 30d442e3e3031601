' Hosts a quick-trade window where the user picks an account, edits one order in the embedded
' ctlOrderQuick control, sees positions in ctlTradePositions, and submits the order. The host must
' call Initialize before the form loads. It then calls SetTradeInfo to load a trade plan, or
' SymbolOnlyMode to clear back to an empty symbol prompt, and gets results back through the public
' events and the GetValues and SymbolMatch members. A user close only hides the form and raises
' OnSessionClosed; the form really closes, and saves its settings, only after Shutdown sets
' mbShutdown. Option support for the loaded symbol is rechecked on a thread-pool worker, which
' polls mbClosed, mbShutdown and IsDisposed so it can stop early, and hands its result to the UI
' thread through Invoke.
Imports System.Threading
Imports System.Runtime.InteropServices
Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports EvveRen.modBrokerageUtility
Imports EvveRen
Imports VTUtility100
Imports VTUtility100.modOptionsUtils
Imports VTUtility100.modUtilityMain
Imports VTUtility100.modUtility
Imports DravoNo
Imports DravoNo.modGlobalsBase
Imports VTTradePlanEngine100.CTradePlanUtils


Public Class frmTradeQuick
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Raised when the order control reports a new symbol, together with the text of the account
    ''' currently selected in cmbAccounts.
    ''' </summary>
    Public Event OnSymbolChange(ByVal oSymbol As DravoNo.INSSymbol, ByVal sAccount As String)
    ''' <summary>
    ''' Raised by cmdSubmit_Click only after the entry order has passed validation and the optional
    ''' confirmation dialog; PlanProcessing reads True while the handlers run.
    ''' </summary>
    Public Event OnSubmitOrder(ByVal oDP As DravoNo.CNSDPBase)
    ''' <summary>
    ''' Raised from FormClosing when a user close is cancelled and the form is hidden instead of
    ''' destroyed.
    ''' </summary>
    Public Event OnSessionClosed()
    Public Event OnValidateTradePlan(ByVal oTradePlan As DravoNo.ITradePlan, ByVal oOrderSupport As DravoNo.IOrderSupport, ByRef nError As DravoNo.ITradePlan.enuValidationError, ByRef sError As String)
    ''' <summary>
    ''' Raised by the four View menu items, each with its own tab value and the current moDP.
    ''' </summary>
    Public Event OnViewTradeManager(ByVal nTradeInterface As EvveRen.modBrokerageUtility.enuTradeInterface, ByVal oDP As DravoNo.CNSDPBase)

    ''' <summary>
    ''' Provides the main and active-chart window handles, chart refresh, the current periodicity
    ''' and compression, and the indicator library; it is set in Initialize, which must therefore
    ''' run before Load.
    ''' </summary>
    Private moOTUtility As DravoNo.IOTUtility
    ''' <summary>
    ''' Supplies the account names, option symbol-type support, and the argument passed to
    ''' ExtendPlan.
    ''' </summary>
    Private moOrderSupport As DravoNo.IOrderSupport
    Private mcolStops As SortedList
    ''' <summary>
    ''' Nothing means symbol-only mode; Submit, GetValues, SymbolMatch and the Periodicity and
    ''' Compression properties all branch on this.
    ''' </summary>
    Private moTradePlan As DravoNo.ITradePlan
    Private moSymbol As DravoNo.INSSymbol
    ''' <summary>
    ''' Identifies the loaded symbol; its Symbol, Country, Exchange and SymbolType drive chart
    ''' refresh, the option-chain check and order reset after submit.
    ''' </summary>
    Private moDP As DravoNo.CNSDPBase
    Private moPositionMgr As DravoNo.IPositionManager
    Private moDataMgr As DravoNo.IDataManager
    Private moOption As DravoNo.IOption
    ''' <summary>
    ''' When True, SetTradeInfo keeps the Option Finder menu item disabled.
    ''' </summary>
    Private mbHasActiveTrade As Boolean
    ''' <summary>
    ''' Step index chosen by SetTradeInfo, exposed through the Step property; SymbolOnlyMode sets it
    ''' to -1.
    ''' </summary>
    Private mnStep As Integer
    ''' <summary>
    ''' Condition index chosen by SetTradeInfo, exposed through the Condition property;
    ''' SymbolOnlyMode sets it to -1.
    ''' </summary>
    Private mnCondition As Integer
    ''' <summary>
    ''' Passed through unchanged to ctlOrderQuick.SetOrder.
    ''' </summary>
    Private mnAdvisor As Integer

    ''' <summary>
    ''' Built in Initialize so the option-chain worker can marshal SetOptionsUI onto the UI thread.
    ''' </summary>
    Private moSetOptionsUIDelegate As SetOptionsUIDelegate
    ''' <summary>
    ''' True only while OnSubmitOrder handlers are running; a Finally block resets it.
    ''' </summary>
    Private mbPlanProcessing As Boolean
    ''' <summary>
    ''' Set only by Shutdown; FormClosing uses it to choose between hiding the form and really
    ''' closing it.
    ''' </summary>
    Private mbShutdown As Boolean
    ''' <summary>True while the user has the form closed (hidden); SetTradeInfo shows it again.</summary>
    Private mbClosed As Boolean

#Region "Translate UI"
    ''' <summary>
    ''' Sets the localized captions; the ampersand in the Submit caption makes S its keyboard
    ''' mnemonic.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.Text = TL("Quick Trade")
        lblAccount.Text = TL("Account:")
        cmdSubmit.Text = TL("&Submit")
        ttMain.SetToolTip(cmbAccounts, TL("Select the account for orders to be placed under."))

    End Sub
#End Region

    ''' <summary>
    ''' Parents the window to the main application handle, restores the saved Keep On Desktop flag
    ''' and window position, then sets the initial focus.
    ''' </summary>
    Private Sub frmTradeQuick_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sProcID As String = String.Empty

        Try

            ' The settings store is opened on the brokerage database and INI table and disposed as
            ' soon as its values are read.
            Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

            ' Needs moOTUtility from Initialize; if Initialize has not run, this throws and the
            ' catch below logs the error.
            CFormUtils.SetParentWindow(moOTUtility.MainHandle, Me.Handle.ToInt32)

            ' The checkbox's designer value serves as the default when no saved value exists.
            chkKeepOnDesktop.Checked = oIni.LoadData("Brokerage Options", "Keep On Desktop", chkKeepOnDesktop.Checked)


            oIni.RestoreFormPosition(Me, Location, Size)

            oIni.Dispose()

            ctlOrderQuick.Focus()

            ' With no trade plan loaded, focus moves to the symbol textbox so the user can type a
            ' symbol at once.
            If Me.moTradePlan Is Nothing Then
                Me.ctlOrderQuick.txtOrderSymbol.Focus()
            End If

            Me.ShowInTaskbar = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            ' Only exceptions for which FilterNativeException returns True are caught; the filter
            ' runs before the stack unwinds and fills sProcID, whose native details are appended
            ' to the logged stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' A user close is cancelled and turned into a hide, so field state survives for later
    ''' SetTradeInfo calls; only after Shutdown does the form close, save settings and terminate the
    ''' positions control.
    ''' </summary>
    Private Sub frmTradeQuick_FormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.FormClosing

        Dim sProcID As String = String.Empty

        Try

            ' Cancel is True unless Shutdown has set mbShutdown first.
            e.Cancel = Not mbShutdown
            If e.Cancel Then
                ' mbClosed also stops any running option-chain worker at its next poll, within
                ' about 100 ms.
                mbClosed = True
                Me.Hide()
                RaiseEvent OnSessionClosed()
            Else
                ' Settings are written only on a real close, so changes made between hides are
                ' persisted when Shutdown runs.
                Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

                oIni.SaveData("Brokerage Options", "Keep On Desktop", chkKeepOnDesktop.Checked)

                oIni.SaveFormPosition(Me, Me.Name)
                oIni.Dispose()

                ' The positions control is terminated only on a real close; a hidden form keeps it
                ' alive.
                Me.ctlTradePositions.Terminate()
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' Pushes the newly chosen account to the trade plan, if one is loaded, and to the order
    ''' control, then asks the trade plan manager to refresh the quick trade for moDP.
    ''' </summary>
    Private Sub cmbAccounts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAccounts.SelectedIndexChanged

        Dim sProcID As String = String.Empty

        Try

            ' Don't modify/maintain individual systems if we don't have an active system.'

            If cmbAccounts.SelectedIndex >= 0 Then

                Dim bHasTradePlan As Boolean
                Dim sAccount As String

                sAccount = CStr(cmbAccounts.Items(cmbAccounts.SelectedIndex))
                ' Captured once so both steps below agree. During Initialize no plan exists yet,
                ' so only the order control is updated.
                bHasTradePlan = Not moTradePlan Is Nothing
                If bHasTradePlan Then
                    moTradePlan.AccountName = sAccount
                End If
                ctlOrderQuick.UpdateAccount(sAccount)

                If bHasTradePlan Then
                    ' The broker manager is notified only when a plan exists, because
                    ' UpdateQuickTrade works on the plan's moDP.
                    goBrokerManager.TradePlanManager.UpdateQuickTrade(moDP)
                End If

            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' The submit checks run in order: a plan is loaded, the typed symbol matches the loaded one,
    ''' the order is not a stock order on an index, the quantity is positive, and ValidateOrder
    ''' succeeds. The optional confirmation follows, then OnSubmitOrder is raised and the form is
    ''' hidden or closed and reset.
    ''' </summary>
    Private Sub cmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click

        Dim sProcID As String = String.Empty

        Try

            Dim bShow As Boolean, bTradeConfirm As Boolean

            Dim nError As ITradePlan.enuValidationError
            Dim sError As String
            Dim oIni As CIni

            ' Declared for validation results but never changed in this method; validation text
            ' comes back through sError.
            nError = ITradePlan.enuValidationError.NoError

            If Not (moTradePlan Is Nothing) Then
                If Me.ctlOrderQuick.IsSymbolMatched Then

                    ' Only the first order of the first condition of step 0 is checked here;
                    ' GetValues returns that same order.
                    With moTradePlan.Steps(0).Conditions(0).Orders(0)
                        ' Stock-class orders cannot target an index symbol; option-class orders on
                        ' an index pass this check.
                        If .OrderClass = IOrder.enuOrderClass.Stock AndAlso moDP.SymbolType = enuSymbolType.Indexes Then
                            MsgBox(TL("Orders directly on an index symbol are not supported."), MsgBoxStyle.Information, TL("Invalid Order"))
                            Exit Sub
                        ElseIf moTradePlan.InitialQuantity <= 0 Then
                            MsgBox(TL("You must have a quantity set before submitting this order."), MsgBoxStyle.Information, TL("Invalid Order"))
                        ' When ValidateOrder returns False, it fills sError with the text shown by
                        ' the final Else branch.
                        ElseIf .ValidateOrder(0, 0, 1, sError) Then
                            oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                            ' Confirmation is on by default when the setting has never been saved.
                            bShow = oIni.LoadData("Brokerage Options", "Use Trade Confirmation", True)
                            oIni.Dispose()

                            If bShow Then
                                Using oTradeConfirmForm As New frmTradeConfirm

                                ' The dialog receives the plan, the current positions for this
                                ' plan and moDP, moDP itself, and the indicator library.
                                oTradeConfirmForm.Initialize(moTradePlan, GetPositionInfo(moTradePlan, moDP).ToArray, moDP, moOTUtility.IndicatorLib)
                                ' Any result other than OK cancels the submit; the Using block
                                ' disposes the dialog on both paths.
                                If oTradeConfirmForm.ShowDialog(Me) <> DialogResult.OK Then
                                    Exit Sub
                                Else
                                    ' When the user ticks the dialog's option, confirmation is
                                    ' switched off in settings, so later submits skip the dialog
                                    ' until the Settings menu turns it back on.
                                    oTradeConfirmForm.GetValues(bTradeConfirm)
                                    If bTradeConfirm Then
                                        oIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                                        oIni.SaveData("Brokerage Options", "Use Trade Confirmation", False)
                                        oIni.Dispose()
                                    End If
                                End If
                                End Using
                            End If

                            CLogUtils.LogIt(String.Format("Quick Trade Submit click: {0}", moTradePlan.Symbol), CLogUtils.enuLogFrequency.Every)

                            Me.DialogResult = DialogResult.OK

                            ' Brings the active chart window to the front before handlers run.
                            CFormUtils.BringToFront(New IntPtr(moOTUtility.ActiveChartHandle))

                            ' The window is hidden before handlers run, unless Keep On Desktop is
                            ' checked.
                            If Not Me.chkKeepOnDesktop.Checked Then Me.Hide()

                            ' PlanProcessing reads True for the whole handler call, and the
                            ' Finally block clears it even if a handler throws.
                            mbPlanProcessing = True
                            Try
                                RaiseEvent OnSubmitOrder(moDP)
                            Finally
                                mbPlanProcessing = False
                            End Try

                            ' Close here goes through FormClosing; unless Shutdown ran, that
                            ' cancels the close, sets mbClosed and raises OnSessionClosed.
                            If Not Me.chkKeepOnDesktop.Checked Then Me.Close()
                            ' Runs on both paths, so a form kept on the desktop is ready for
                            ' another order on the same symbol and symbol type.
                            Me.ctlOrderQuick.Reset(moDP.Symbol, moDP.SymbolType)

                        Else
                            MsgBox(sError, MsgBoxStyle.Information, TL("Invalid Order"))
                        End If
                    End With

                Else
                    ' The typed symbol differs from the loaded one until the user presses Enter in
                    ' the symbol box and a plan for it is loaded.
                    MsgBox(TL("The symbol entered for the order does not match the symbol loaded, " & _
                              "please hit the Enter key in the symbol textbox to load the symbol you desire."), MsgBoxStyle.Information, _
                           TL("Invalid Symbol"))
                End If
            Else
                ' No trade plan is loaded, as happens after Initialize or SymbolOnlyMode.
                MsgBox(TL("Please enter a valid symbol to trade."), MsgBoxStyle.Information, TL("Invalid Symbol"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

#Region "Trade Manager Menu"
    ''' <summary>
    ''' The four View handlers are attached with AddHandler in CreateMainMenu rather than Handles;
    ''' each raises OnViewTradeManager with its own tab and the current moDP.
    ''' </summary>
    Private Sub mnuViewTradeManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sProcID As String = String.Empty

        Try

            RaiseEvent OnViewTradeManager(enuTradeInterface.ManagerTab, moDP)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' Requests the trade plan tab for the current moDP.
    ''' </summary>
    Private Sub mnuViewTradePlan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sProcID As String = String.Empty

        Try

            RaiseEvent OnViewTradeManager(enuTradeInterface.TradePlanTab, moDP)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' Requests the trade log tab for the current moDP.
    ''' </summary>
    Private Sub mnuViewTradeLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sProcID As String = String.Empty

        Try

            RaiseEvent OnViewTradeManager(enuTradeInterface.TradeLogTab, moDP)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' Attached only when goSecurity authorizes the options module, and enabled only by
    ''' SetTradeInfo.
    ''' </summary>
    Private Sub mnuViewOptionFinder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sProcID As String = String.Empty

        Try

            RaiseEvent OnViewTradeManager(enuTradeInterface.OptionFinderTab, moDP)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub
#End Region

#Region "Settings Menu"
    ''' <summary>
    ''' Loads three brokerage settings with defaults, shows the settings dialog, and writes the
    ''' values back only when the dialog returns OK.
    ''' </summary>
    Private Sub mnuSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim sProcID As String = String.Empty

        Try

            Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            Dim oSettingsForm As frmTradeSettings
            Dim nTradeInterface As enuTradeInterface
            Dim nOrderType As IOrder.enuOrderType
            Dim bTradeConfirm As Boolean

            oSettingsForm = New frmTradeSettings

            ' The enum values are stored as integers and cast back on load; SessionTab is the
            ' default when nothing is saved.
            nTradeInterface = CType(oIni.LoadData("Brokerage Options", "Default Trade Interface", enuTradeInterface.SessionTab), enuTradeInterface)

            ' None is the order-type default when no value is saved.
            nOrderType = CType(oIni.LoadData("Brokerage Options", "Default Order Type", IOrder.enuOrderType.None), IOrder.enuOrderType)
            bTradeConfirm = oIni.LoadData("Brokerage Options", "Use Trade Confirmation", True)

            ' The dialog starts from the stored values and returns the edited values through
            ' GetValues.
            oSettingsForm.Initialize(nTradeInterface, nOrderType, bTradeConfirm)
            If oSettingsForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                oSettingsForm.GetValues(nTradeInterface, nOrderType, bTradeConfirm)
                oIni.SaveData("Brokerage Options", "Default Trade Interface", CInt(nTradeInterface))

                oIni.SaveData("Brokerage Options", "Default Order Type", CInt(nOrderType))
                oIni.SaveData("Brokerage Options", "Use Trade Confirmation", bTradeConfirm)
            End If
            ' The dialog and settings store are disposed on both OK and Cancel.
            oSettingsForm.Dispose()
            oIni.Dispose()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Prepares the order control to close the selected position. It sets the order class from the
    ''' position's option contract, converts quantity to shares, seeds the plan quantity on the
    ''' entry step, sets the resting percentage and chooses Sell or Cover.
    ''' </summary>
    Private Sub ctlTradePositions_OnPositionSelected(ByVal oPosition As DravoNo.IPosition) Handles ctlTradePositions.OnPositionSelected

        Dim sProcID As String = String.Empty

        Try

            Dim nOptionExpirationRange As Integer
            Dim nOptionOffsetAmount As Integer
            Dim nQuantity As Single
            Dim bOptionITM As Boolean
            Dim bUseWeeklyOptions As Boolean
            Dim oTPOrder As ITradePlanOrder

            ' Load up inputs from position.
            oTPOrder = Me.ctlOrderQuick.TPOrder
            ' A position with no option contract is treated as a stock position.
            If oPosition.OptionContract Is Nothing Then
                oTPOrder.OrderClass = IOrder.enuOrderClass.Stock
            Else
                oTPOrder.OptionContract = oPosition.OptionContract.Clone
                ' The ITM, expiration range, offset and weekly settings are copied only when
                ' GetGenericTradePlanSettings returns True; rolling is always turned off for these
                ' orders.
                If GetGenericTradePlanSettings(oTPOrder.OptionContract, moDP, GetLastRec(moDP), bOptionITM, nOptionExpirationRange, nOptionOffsetAmount, bUseWeeklyOptions) Then
                    oTPOrder.OptionITM = bOptionITM
                    oTPOrder.OptionRoll = False
                    oTPOrder.OptionExpiration = nOptionExpirationRange
                    oTPOrder.OptionOffsetAmount = nOptionOffsetAmount
                    oTPOrder.UseWeeklyOptions = bUseWeeklyOptions
                End If

                ' The contract's Call flag picks between the Call and Put order classes.
                If oTPOrder.OptionContract.Call Then oTPOrder.OrderClass = IOrder.enuOrderClass.Call _
                Else oTPOrder.OrderClass = IOrder.enuOrderClass.Put
            End If

            ' The absolute value makes short positions give a positive quantity; the sign is used
            ' again below to choose between Sell and Cover.
            nQuantity = Math.Abs(oPosition.AggregateQuantity)
            ' Option quantities are scaled by the contract Unit, or by 100 when there is no
            ' contract. For example, AggregateQuantity -3 with Unit 100 gives 300. On step 0 with
            ' no initial quantity, DetermineInitialQuantity(300) fills it. With InitialQuantity
            ' 600, QuantityPercent becomes 300 / 600 * 100 = 50, and a zero InitialQuantity leaves
            ' the percent unchanged. The negative aggregate then selects Cover, where a positive
            ' one selects Sell.
            If oTPOrder.OrderClass = IOrder.enuOrderClass.Put OrElse oTPOrder.OrderClass = IOrder.enuOrderClass.Call Then
                If Not oTPOrder.OptionContract Is Nothing _
                Then nQuantity *= oTPOrder.OptionContract.Unit _
                Else nQuantity *= 100
            End If
            ' Set initial quantity if we're working the entry.
            If Me.ctlOrderQuick.Step = 0 AndAlso moTradePlan.InitialQuantity <= 0 Then moTradePlan.InitialQuantity = moTradePlan.DetermineInitialQuantity(nQuantity)

            ' Now set the resting quantity.
            If moTradePlan.InitialQuantity Then oTPOrder.QuantityPercent = (nQuantity / moTradePlan.InitialQuantity) * 100

            ' Set the order action.
            If oPosition.AggregateQuantity > 0 _
            Then oTPOrder.OrderAction = IOrder.enuOrderAction.Sell _
            Else oTPOrder.OrderAction = IOrder.enuOrderAction.Cover

            ' Refresh the screen.
            Me.ctlOrderQuick.RefreshOrderData()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' The positions control reports layout changes, such as rows added or removed, so the form
    ''' restacks and resizes its controls.
    ''' </summary>
    Private Sub ctlTradePositions_OnLayoutUpdate() Handles ctlTradePositions.OnLayoutUpdate

        Dim sProcID As String = String.Empty

        Try
            AdjustLayout()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try
    End Sub

#Region "ctlOrderQuick"
    ''' <summary>
    ''' Forwards the symbol change with the selected account text.
    ''' </summary>
    Private Sub ctlOrderQuick_OnSymbolChange(ByVal oSymbol As DravoNo.INSSymbol) Handles ctlOrderQuick.OnSymbolChange

        Dim sProcID As String = String.Empty

        Try

            RaiseEvent OnSymbolChange(oSymbol, Me.cmbAccounts.SelectedItem.ToString)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try

    End Sub

    ''' <summary>
    ''' After any order edit, the chart for moDP is refreshed so it shows the changed order.
    ''' </summary>
    Private Sub ctlOrderQuick_OnOrderUpdated(ByVal ctlSender As VTTradePlanEngine100.ctlOrderQuick, ByVal oArgs As VTTradePlanEngine100.ctlOrderQuick.CEventArgs) Handles ctlOrderQuick.OnOrderUpdated
        Dim sProcID As String = String.Empty

        Try

            With moDP
                moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)

            End With

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, True)

        End Try
    End Sub
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' One-time setup that must precede showing the form. It stores the services, starts the order
    ''' control on a blank equity symbol, fills the accounts, shows no positions, and builds the
    ''' menu the later SetTradeInfo calls depend on.
    ''' </summary>
    Public Sub Initialize(ByVal oOTUtility As DravoNo.IOTUtility, ByVal oOrderSupport As DravoNo.IOrderSupport, ByVal sDefaultAccount As String, ByVal colStops As SortedList)

        Dim sProcID As String = String.Empty

        Try

            Dim oIni As New CIni

            ' Built before any worker can be queued, because UpdateOptionChainThread invokes
            ' through it.
            moSetOptionsUIDelegate = New SetOptionsUIDelegate(AddressOf SetOptionsUI)

            moOTUtility = oOTUtility
            moOrderSupport = oOrderSupport
            ' Kept from the caller; no member here reads it.
            mcolStops = colStops

            ' A blank equity symbol puts the order control in its empty state until a plan
            ' arrives.
            Me.ctlOrderQuick.Initialize(moOTUtility, moOrderSupport, String.Empty, enuSymbolType.Equity, False)

            ' Runs before anything reads cmbAccounts.SelectedItem; the selection it makes fires
            ' SelectedIndexChanged while no plan is loaded.
            InitAccounts(moOrderSupport, sDefaultAccount)

            Me.ctlTradePositions.DisplayNoPositions()
            Me.ctlOrderQuick.SymbolOnly()
            Me.lblSymbol.Text = DravoNo.modLocalize.TL("No Symbol - Enter Symbol Below")

            ' Must precede SetTradeInfo, which finds the menu items by the names set in
            ' CreateMainMenu.
            CreateMainMenu()
            AdjustLayout()

            ' When the user is entitled to options but moDP reports no option support, a
            ' background recheck runs. Otherwise the option-chain button is enabled to match the
            ' entitlement. moDP is normally Nothing here unless the DP property was set first.
            If goGlobals.EntitledForOptions AndAlso Not (moDP Is Nothing) AndAlso Not moDP.SupportsOptions Then
                Dim oParams() As Object = {moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType}

                ' The array order Symbol, Country, Exchange, SymbolType must match the unpacking
                ' in UpdateOptionChainThread.
                ThreadPool.QueueUserWorkItem(AddressOf UpdateOptionChainThread, oParams)

            Else
                ctlOrderQuick.cmdOptionChain.Enabled = goGlobals.EntitledForOptions
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Setting the flag first makes the following Close pass through FormClosing uncancelled, so
    ''' settings are saved and the positions control is terminated. The flag also stops the
    ''' option-chain worker.
    ''' </summary>
    Public Sub Shutdown()

        Dim sProcID As String = String.Empty

        Try

            mbShutdown = True
            Me.Close()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns to the no-plan state: moTradePlan, moDP and moSymbol are cleared, Step and Condition
    ''' read -1, and the order control is disabled except for the symbol entry.
    ''' </summary>
    Public Sub SymbolOnlyMode()

        Dim sProcID As String = String.Empty

        Try

            moTradePlan = Nothing
            moDP = Nothing
            moSymbol = Nothing
            mnAdvisor = 0
            mnStep = -1
            mnCondition = -1
            Me.ctlOrderQuick.ResetDisable(String.Empty, enuSymbolType.Equity)
            Me.ctlOrderQuick.SymbolOnly()
            Me.lblSymbol.Text = DravoNo.modLocalize.TL("No Symbol - Enter Symbol Below")

            ' Put the symbol's focus on the order quick control.
            Me.ctlOrderQuick.Focus()
            ' Focusing the control first and then its inner textbox puts the caret in the symbol
            ' box.
            Me.ctlOrderQuick.txtOrderSymbol.Focus()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Uses the currently selected step to determine which condition and order to set up on the form.
    ''' </summary>
    ''' <param name="oTradePlan"></param>
    ''' <param name="oSymbol"></param>
    ''' <remarks></remarks>
    Public Sub SetTradeInfo(ByVal oTradePlan As DravoNo.ITradePlan, ByVal oPositionManager As DravoNo.IPositionManager, ByVal oSymbol As DravoNo.INSSymbol, ByVal oDataManager As DravoNo.IDataManager, ByVal oDP As DravoNo.CNSDPBase, ByVal oOption As DravoNo.IOption, ByVal nAdvisor As Integer, ByVal bHasActiveTrade As Boolean)
        ' Stores every piece of trade context, then applies it through the parameterless overload,
        ' then runs the same option-chain check as Initialize for the new moDP.
        Dim sProcID As String = String.Empty

        Try
            ' Cleared first, so a worker queued below is not stopped by a close flag left from an
            ' earlier hide.
            mbClosed = False

            ' Set trade info.
            moTradePlan = oTradePlan
            moPositionMgr = oPositionManager
            moSymbol = oSymbol
            moDataMgr = oDataManager
            moOption = oOption
            mnAdvisor = nAdvisor
            moDP = oDP
            mbHasActiveTrade = bHasActiveTrade
            ' Apply the info.


            SetTradeInfo()


            ' The check repeats here because moDP usually becomes available only now.
            If goGlobals.EntitledForOptions AndAlso Not (moDP Is Nothing) AndAlso Not moDP.SupportsOptions Then
                Dim oParams() As Object = {moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType}

                ThreadPool.QueueUserWorkItem(AddressOf UpdateOptionChainThread, oParams)

            Else
                ctlOrderQuick.cmdOptionChain.Enabled = goGlobals.EntitledForOptions
            End If


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Applies the stored context to the UI and requires moTradePlan, moDP, moSymbol, moDataMgr,
    ''' moPositionMgr and the main menu. It works on the plan's current step. When that step has a
    ''' single order condition, its indexes are used and the plan is extended without adding an
    ''' order; otherwise an order is added and the last condition and order are shown.
    ''' </summary>
    Public Sub SetTradeInfo()

        Dim sProcID As String = String.Empty

        Try

            Dim oView As MenuItem
            Dim oItem As MenuItem

            ' Set info.
            moTradePlan.AccountName = CStr(cmbAccounts.SelectedItem)

            ' Get the next condition and order to display on screen.
            ' Pass it to the next screen or use it if already on the form.
            Dim nStep As Integer = moTradePlan.CurrentStep
            Dim oRecentStep As DravoNo.ITradeStep

            ' CurrentStep must be a valid index into Steps.
            oRecentStep = moTradePlan.Steps(nStep)

            Dim nCondition As Integer, nOrder As Integer

            ' HasOneOrderCondition returns the condition and order indexes through its ByRef
            ' arguments when it returns True.
            If Not oRecentStep.HasOneOrderCondition(nCondition, nOrder) Then
                ' Add an order.
                moTradePlan.ExtendPlan(moOrderSupport, moDP, True, moOption)
                ' The newly added order is taken to be the last order of the last condition. For
                ' example, 3 conditions with 2 orders in the last gives nCondition 2 and nOrder 1.
                nCondition = moTradePlan.Steps(nStep).Conditions.Count - 1
                nOrder = moTradePlan.Steps(nStep).Conditions(nCondition).Orders.Count - 1

            Else
                moTradePlan.ExtendPlan(moOrderSupport, moDP, False, Nothing)
            End If

            ' The order index is not kept; UpdateOrder reads it back from ctlOrderQuick.
            mnStep = nStep
            mnCondition = nCondition

            ' Apply the step, condition, and order.
            ' Set up symbol positions.
            Me.ctlTradePositions.Terminate()
            ' The positions control is torn down and rebuilt with the current account, periodicity
            ' and compression, so positions from a previous symbol or account are replaced.
            Me.ctlTradePositions.Initialize(moDataMgr, cmbAccounts.SelectedItem.ToString, moDP.Periodicity, moDP.Compression)


            ' Positions are shown before the order is loaded into ctlOrderQuick.
            Me.ctlTradePositions.DisplayPositions(moPositionMgr)
            Me.ctlOrderQuick.SetOrder(moTradePlan, moSymbol, moDP, mnAdvisor, nStep, nCondition, nOrder)

            ' Game mode hides the real symbol behind a fixed caption.
            If goGlobals.Mode = enuMode.Game Then
                Me.lblSymbol.Text = "SYM - Game Symbol"
            Else
                ' In server game mode the display symbol takes the place of the symbol name, so
                ' the name is never shown.
                Me.lblSymbol.Text = String.Format("{0} - {1}", goGlobals.DisplaySymbol(moSymbol.Symbol), If(goGlobals.ServerGameMode, goGlobals.DisplaySymbol(moSymbol.Symbol), moSymbol.Name))
            End If

            ' mnuView starts disabled in CreateMainMenu and is enabled once a plan is loaded.
            oView = Me.Menu.MenuItems("mnuView")
            oView.Enabled = True

            ' The item is missing when the options module is not authorized, hence the Nothing
            ' check.
            oItem = oView.MenuItems("mnuViewOptionFinder")
            If Not (oItem Is Nothing) Then
                ' Option Finder is enabled only when four conditions hold: the period is not
                ' calculated or is Pivot periodicity, moDP supports options, there is no active
                ' trade, and the broker supports option symbols.
                oItem.Enabled = Not (moDP.Period.Calculated AndAlso moDP.Period.Periodicity <> enuPeriodicity.Pivot) AndAlso moDP.SupportsOptions AndAlso Not mbHasActiveTrade AndAlso moOrderSupport.SymbolTypeSupported(enuSymbolType.Options)
            End If

            ' The caption and order control may have changed size, so the form is re-laid out.
            AdjustLayout()

            With moDP
                ' The chart is refreshed so it shows the plan just applied.
                moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Reloads an order if the order matches the step, condition, and order sent in.
    ''' </summary>
    Public Sub UpdateOrder(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nOrder As Integer)
        ' Reloads the order only when ctlOrderQuick is showing exactly that step, condition and
        ' order. For example, UpdateOrder(1, 0, 0) does nothing while the control shows (0, 0, 0).
        Dim sProcID As String = String.Empty

        Try

            If Me.ctlOrderQuick.Step = nStepIndex AndAlso Me.ctlOrderQuick.Condition = nConditionIndex AndAlso Me.ctlOrderQuick.Order = nOrder Then
                Me.ctlOrderQuick.SetOrder(moTradePlan, moSymbol, moDP, mnAdvisor, Me.ctlOrderQuick.Step, Me.ctlOrderQuick.Condition, Me.ctlOrderQuick.Order)
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub


    ''' <summary>
    ''' The first update for an empty list uses DisplayPositions to build the rows; later updates
    ''' change them in place. Layout is then adjusted because the row count may change.
    ''' </summary>
    Public Sub UpdatePosition(ByVal oPositionManager As DravoNo.IPositionManager)

        Dim sProcID As String = String.Empty

        Try

            If Me.ctlTradePositions.NumPositions <= 0 Then
                Me.ctlTradePositions.DisplayPositions(oPositionManager)
            Else
                Me.ctlTradePositions.UpdatePosition(oPositionManager)

            End If
            Me.AdjustLayout()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Gets the account the trade is for, the quantity to trade with, and the order to place.
    ''' </summary>
    ''' <param name="sAccount"></param>
    ''' <param name="fQuantity"></param>
    ''' <param name="oTPOrder"></param>
    ''' <remarks></remarks>

    Public Sub GetValues(ByRef sAccount As String, ByRef fQuantity As Single, ByRef oTPOrder As DravoNo.ITradePlanOrder)

        ' Leaves the ByRef arguments untouched when no plan is loaded, so callers should
        ' initialize them. Otherwise it returns the plan's account, its initial quantity, and the
        ' Clone result of the entry order (step 0, condition 0, order 0).
        Dim sProcID As String = String.Empty

        Try

            If Not (moTradePlan Is Nothing) Then

                ' Get account and trade plan info.
                sAccount = moTradePlan.AccountName
                oTPOrder = moTradePlan.Steps(0).Conditions(0).Orders(0).Clone
                fQuantity = moTradePlan.InitialQuantity
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    Public Sub GetValues(ByRef oTradePlan As DravoNo.ITradePlan)

        ' Returns the form's own plan reference, or Nothing in symbol-only mode.
        Dim sProcID As String = String.Empty

        Try

            oTradePlan = moTradePlan

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    Public Sub GetSymbolPC(ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As DravoNo.enuSymbolType, ByRef nPeriodicity As DravoNo.enuPeriodicity, ByRef nCompression As Short)

        ' Outputs are left unchanged when no plan is loaded.
        Dim sProcID As String = String.Empty

        Try

            If Not moTradePlan Is Nothing Then
                With moTradePlan
                    sSymbol = .Symbol
                    sCountry = .Country
                    sExchange = .Exchange
                    nSymbolType = .SymbolType
                    nPeriodicity = .Periodicity
                    nCompression = .Compression
                End With
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns true if the passed params match the trade plan object params.
    ''' </summary>
    ''' <param name="sSymbol"></param>
    ''' <param name="sCountry"></param>
    ''' <param name="sExchange"></param>
    ''' <param name="nSymbolType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SymbolMatch(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As Boolean

        ' Every field must compare equal through CompareTo. String CompareTo is case-sensitive, so
        ' "ABC" does not match "abc"; enum CompareTo compares underlying values. Returns False in
        ' symbol-only mode.
        Dim sProcID As String = String.Empty

        Try

            If moTradePlan Is Nothing Then
                Return False
            Else
                Return moTradePlan.Symbol.CompareTo(sSymbol) = 0 AndAlso _
                        moTradePlan.Country.CompareTo(sCountry) = 0 AndAlso _
                        moTradePlan.Exchange.CompareTo(sExchange) = 0 AndAlso _
                        moTradePlan.SymbolType.CompareTo(nSymbolType) = 0
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Function

    ''' <summary>
    ''' Returns true if the passed params match the trade plan object params.
    ''' </summary>
    ''' <param name="oTradePlan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SymbolMatch(ByVal oTradePlan As DravoNo.ITradePlan) As Boolean

        ' A Nothing argument gives False; otherwise the plan's four symbol fields go through the
        ' string-based overload.
        Dim sProcID As String = String.Empty

        Try

            If oTradePlan Is Nothing Then
                Return False
            Else
                With oTradePlan
                    Return SymbolMatch(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Function

    Public Function SymbolMatch(ByVal oPositionMgr As DravoNo.IPositionManager) As Boolean

        ' A Nothing position manager gives False; otherwise its symbol fields are compared with
        ' the loaded plan.
        Dim sProcID As String = String.Empty

        Try

            If oPositionMgr Is Nothing Then
                Return False
            Else
                With oPositionMgr
                    Return SymbolMatch(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Function

    Public Function SymbolMatch(ByVal oDP As DravoNo.CNSDPBase) As Boolean

        ' A Nothing moDP argument gives False; otherwise its symbol fields are compared with the
        ' loaded plan.
        Dim sProcID As String = String.Empty

        Try

            If oDP Is Nothing Then
                Return False
            Else
                With oDP
                    Return SymbolMatch(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Function


    ''' <summary>
    ''' Returns true if the passed params match the trade plan object params.
    ''' </summary>
    ''' <param name="oRTData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SymbolPCMatch(ByVal oRTData As DravoNo.IOTRTData, ByVal nPeriodicity As DravoNo.enuPeriodicity, ByVal nCompression As Short) As Boolean

        ' Matches only when the real-time data's symbol fields match the plan and the given
        ' periodicity and compression both equal the plan's. bMatch is computed only after the
        ' symbol matches.
        Dim sProcID As String = String.Empty
        Dim bMatch As Boolean

        Try

            If oRTData Is Nothing Then Return False
            If moTradePlan Is Nothing Then Return False
            Dim bSymbolMatch As Boolean
            With oRTData
                bSymbolMatch = SymbolMatch(.Symbol, .Country, .Exchange, .SymbolType)
                If bSymbolMatch Then bMatch = moTradePlan.Periodicity = nPeriodicity AndAlso moTradePlan.Compression = nCompression
            End With
            Return bSymbolMatch AndAlso bMatch

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

        End Try

    End Function
#End Region

#Region "Public Property"

    ''' <summary>
    ''' Stores the value and also hands it to ctlOrderQuick, so both hold the same moDP. Setting it
    ''' before Initialize lets the option check there see a symbol.
    ''' </summary>
    Public WriteOnly Property DP() As DravoNo.CNSDPBase

        Set(ByVal Value As CNSDPBase)

            Dim sProcID As String = String.Empty

            Try

                moDP = Value
                Me.ctlOrderQuick.DP = moDP

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Set

    End Property

    ''' <summary>
    ''' Returns the symbol stored by SetTradeInfo, or Nothing after SymbolOnlyMode.
    ''' </summary>
    Public ReadOnly Property SymbolObject() As DravoNo.INSSymbol
        Get

            Dim sProcID As String = String.Empty

            Try

                Return moSymbol

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property


    ''' <summary>
    ''' Lets code called from an OnSubmitOrder handler detect that a submit is in progress.
    ''' </summary>
    Public ReadOnly Property PlanProcessing() As Boolean
        Get

            Dim sProcID As String = String.Empty

            Try

                Return mbPlanProcessing

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Defaults to True when no plan is loaded.
    ''' </summary>
    Public ReadOnly Property IsLong() As Boolean
        Get

            Dim sProcID As String = String.Empty

            Try

                If Not moTradePlan Is Nothing Then
                    Return moTradePlan.LongSide
                Else
                    Return True
                End If

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Reads -1 after SymbolOnlyMode and 0 before any SetTradeInfo call, since the field starts at
    ''' the Integer default.
    ''' </summary>
    Public ReadOnly Property [Step]() As Integer
        Get

            Dim sProcID As String = String.Empty

            Try

                Return mnStep

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Follows the same values as Step: -1 after SymbolOnlyMode and 0 before any SetTradeInfo call.
    ''' </summary>
    Public ReadOnly Property Condition() As Integer
        Get

            Dim sProcID As String = String.Empty

            Try

                Return mnCondition

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Uses the plan's periodicity when loaded, otherwise the application's current one; the
    ''' compression returned alongside it is discarded.
    ''' </summary>
    Public ReadOnly Property Periodicity() As DravoNo.enuPeriodicity
        Get

            Dim sProcID As String = String.Empty

            Try

                Dim nCompression As Short, nPeriodicity As DravoNo.enuPeriodicity

                If Not moTradePlan Is Nothing Then
                    nPeriodicity = moTradePlan.Periodicity
                Else
                    moOTUtility.GetCurrentPC(nPeriodicity, nCompression)
                End If
                Return nPeriodicity

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' Uses the plan's compression when loaded, otherwise the application's current one; the
    ''' periodicity returned alongside it is discarded.
    ''' </summary>
    Public ReadOnly Property Compression() As Short
        Get

            Dim sProcID As String = String.Empty

            Try

                Dim nCompression As Short, nPeriodicity As DravoNo.enuPeriodicity

                If Not moTradePlan Is Nothing Then
                    nCompression = moTradePlan.Compression
                Else
                    moOTUtility.GetCurrentPC(nPeriodicity, nCompression)
                End If
                Return nCompression

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property

    ''' <summary>
    ''' Exposes the checkbox that decides whether submit hides and closes the form.
    ''' </summary>
    Public ReadOnly Property KeepOnDesktop() As Boolean
        Get

            Dim sProcID As String = String.Empty

            Try

                Return chkKeepOnDesktop.Checked

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcID)

                LogError(ex, Err.Number, Err.Description, ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sProcID, False)

            End Try

        End Get
    End Property
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Builds a View menu and a Settings item in code. View and Option Finder start disabled until
    ''' SetTradeInfo enables them, and Option Finder is attached and added only when the options
    ''' module is authorized.
    ''' </summary>
    Private Sub CreateMainMenu()

        Dim oMainMenu As New MainMenu
        Dim oView As New MenuItem
        Dim oViewOptionFinder As MenuItem
        Dim oViewTradeManager As MenuItem
        Dim oViewTradePlan As MenuItem
        Dim oViewTradeLog As MenuItem
        Dim oSettings As New MenuItem

        ' These names are how SetTradeInfo later finds the View menu and Option Finder item in the
        ' MenuItems collections.
        oView.Name = "mnuView"
        oViewOptionFinder = New MenuItem : oViewOptionFinder.Name = "mnuViewOptionFinder"
        oView.Text = TL("View")
        oSettings.Text = TL("Settings")
        oViewTradeManager = New MenuItem : oViewTradeManager.Text = TL("Trade Manager")
        oViewTradePlan = New MenuItem : oViewTradePlan.Text = TL("Trade Plan")
        oViewTradeLog = New MenuItem : oViewTradeLog.Text = TL("Trade Log")
        oViewOptionFinder.Text = TL("Option Finder")

        oView.Enabled = False
        oViewOptionFinder.Enabled = False

        AddHandler oSettings.Click, AddressOf mnuSettings_Click
        AddHandler oViewTradeManager.Click, AddressOf mnuViewTradeManager_Click
        AddHandler oViewTradePlan.Click, AddressOf mnuViewTradePlan_Click
        AddHandler oViewTradeLog.Click, AddressOf mnuViewTradeLog_Click

        ' Without authorization, the handler is not attached and the item below is not added.
        If goSecurity.AuthorizedOptionsModule() Then AddHandler oViewOptionFinder.Click, AddressOf mnuViewOptionFinder_Click

        oView.MenuItems.Add(oViewTradeManager)
        oView.MenuItems.Add(oViewTradePlan)
        oView.MenuItems.Add(oViewTradeLog)

        If goSecurity.AuthorizedOptionsModule() Then oView.MenuItems.Add(oViewOptionFinder)

        oMainMenu.MenuItems.Add(oView)
        oMainMenu.MenuItems.Add(oSettings)

        ' Assigning Menu attaches the built menu to the form.
        Me.Menu = oMainMenu

    End Sub

    ''' <summary>
    ''' Fills cmbAccounts with the supported account names, sorted by the default string comparer,
    ''' then selects the default account by name or falls back to the first entry. Either selection
    ''' fires SelectedIndexChanged.
    ''' </summary>
    Private Sub InitAccounts(ByVal oOrderSupport As DravoNo.IOrderSupport, ByVal sDefaultAccount As String)

        Dim colAccounts As New List(Of String)
        Dim nIndex As Integer

        With oOrderSupport

            If .NumSupportedAccounts() > 0 Then
                For nIndex = 0 To .NumSupportedAccounts() - 1
                    Dim sAccount As String = .GetAccountName(nIndex)

                    colAccounts.Add(sAccount)
                Next
            End If
        End With

        ' Order the accounts alphabetically.
        colAccounts.Sort()
        ' The accounts are added in sorted order, so index 0 is the first name alphabetically.
        cmbAccounts.Items.AddRange(colAccounts.ToArray)
        ' A Nothing or empty default account falls back to index 0.
        If Not sDefaultAccount Is Nothing AndAlso sDefaultAccount.Length > 0 Then
            cmbAccounts.SelectedItem = sDefaultAccount
        Else
            cmbAccounts.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Stacks ctlOrderQuick below ctlTradePositions and the checkbox below ctlOrderQuick, using
    ''' their margins, then resizes the form to fit. The width is the largest of the client width,
    ''' the positions table's preferred width plus 10, and the order control width.
    ''' </summary>
    Private Sub AdjustLayout()

        ' Handle width.
        Dim nBorderWidth As Integer = Me.Width - Me.ClientSize.Width
        ' nBorderWidth is the whole horizontal frame, and nBorderHeight is the vertical frame
        ' minus it. For example, Width 420 with ClientSize.Width 404 gives 16, and Height 500 with
        ' ClientSize.Height 440 gives 500 - 440 - 16 = 44.
        Dim nBorderHeight As Integer = Me.Height - Me.ClientSize.Height - nBorderWidth
        Dim nWidth As Integer = Me.Width - nBorderWidth

        nWidth = Math.Max(nWidth, Me.ctlTradePositions.tlpPositions.PreferredSize.Width + 10)
        nWidth = Math.Max(nWidth, Me.ctlOrderQuick.Width)

        Me.ctlOrderQuick.Top = Me.ctlTradePositions.Top + Me.ctlTradePositions.Height + Me.ctlTradePositions.Margin.Bottom + Me.ctlOrderQuick.Margin.Top

        Me.chkKeepOnDesktop.Top = Me.ctlOrderQuick.Top + Me.ctlOrderQuick.Height + Me.chkKeepOnDesktop.Margin.Top

        ' Continuing the example, a checkbox at Top 300, Height 17 and bottom margin 3 gives
        ' nHeight = 44 + 300 + 17 + 3 + 16 = 380.
        Dim nHeight As Integer = nBorderHeight + Me.chkKeepOnDesktop.Top + Me.chkKeepOnDesktop.Height + Me.chkKeepOnDesktop.Margin.Bottom + nBorderWidth
        Dim nRWidth As Integer = nBorderWidth + Me.ctlOrderQuick.Margin.Left + nWidth + Me.ctlOrderQuick.Margin.Right

        ' Resizing and repainting happen only when the computed size differs from the current one.
        If Me.Height <> nHeight OrElse Me.Width <> nRWidth Then
            Me.Size = New Size(nRWidth, nHeight)
            ' Recomputed after the resize, so the checkbox follows ctlOrderQuick if resizing moved
            ' it or changed its height.
            Me.chkKeepOnDesktop.Top = Me.ctlOrderQuick.Top + Me.ctlOrderQuick.Height + Me.chkKeepOnDesktop.Margin.Top

            ' Repaints at once so the new layout shows.
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. It starts an async option update, polls every 100 ms until the
    ''' update completes or the form closes, is shut down or is disposed, then loads the result. If
    ''' the symbol supports options, it refreshes the order control on the UI thread.
    ''' </summary>
    Private Sub UpdateOptionChainThread(ByVal oParams As Object)

        ' The elements are Symbol, Country, Exchange and SymbolType, in the order built by
        ' Initialize and SetTradeInfo.
        Dim oParamAry() As Object = oParams
        Dim oOptionable As DravoNo.IOptionable
        Dim oResult As IAsyncResult
        Dim sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType
        Dim oEx As Exception

        sSymbol = oParamAry(0)
        sCountry = oParamAry(1)
        sExchange = oParamAry(2)
        nSymbolType = oParamAry(3)

        Try
            ' The two Nothing arguments mean no completion callback or state is passed; completion
            ' is detected by polling IsCompleted.
            oResult = goOptionsDataManager.BeginUpdateOptionable(sSymbol, sCountry, sExchange, nSymbolType, True, True, Nothing, Nothing)

            While Not (mbClosed OrElse mbShutdown OrElse Me.IsDisposed)

                ' Polling rather than blocking lets the loop notice a close within about 100 ms.
                If oResult.IsCompleted Then Exit While Else Thread.Sleep(100)
            End While

            ' Checked again because the loop also ends when the form closes; in that case nothing
            ' is loaded or invoked.
            If mbClosed OrElse mbShutdown OrElse Me.IsDisposed Then Exit Sub

            oOptionable = goOptionsDataManager.LoadOptionable(sSymbol, sCountry, sExchange, nSymbolType)

            If Not (oOptionable Is Nothing) Then
                If oOptionable.SupportsOptions Then
                    ' Controls must be touched on their own thread, so the refresh is marshalled
                    ' with Invoke, which waits until the UI thread runs it.
                    Me.Invoke(moSetOptionsUIDelegate, True)
                End If
            End If
        Catch oEx
            ' Exceptions are logged rather than rethrown, because an unhandled exception on a
            ' thread-pool thread ends the process.
            Log("frmTradeQuick: Update options chain failed - " & oEx.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only refreshes the order control's data; the flag is not read.
    ''' </summary>
    Private Sub SetOptionsUI(ByVal bOptionSupport As Boolean)

        ctlOrderQuick.RefreshOrderData()

    End Sub
#End Region

#Region "Delegates"
    ''' <summary>
    ''' Its signature matches SetOptionsUI so that Control.Invoke can call it with one Boolean
    ''' argument.
    ''' </summary>
    Private Delegate Sub SetOptionsUIDelegate(ByVal bOptionSupport As Boolean)

#End Region

End Class
