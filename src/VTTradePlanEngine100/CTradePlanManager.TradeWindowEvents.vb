' Handles the events raised by the trade windows (Quick Trade, Trade Manager, the remote trade
' plan setup form and Trade Throttle) and turns their input into trade plan work on the shared
' plan manager. Each handler runs inside a Try whose Catch fires only when FilterNativeException
' accepts the exception, and then logs it with the native details that filter put into sMsg. The
' session-closed handlers read the form's symbol before shutting the form down. They then close
' its owned forms, drop the form reference, unregister from the data manager and refresh the
' chart. Template, validation, clone and submit events pass through TradePlanTemplate,
' TranslatePlan, ValidateTradePlan and StartTradePlan. The throttle handler either closes
' positions or builds one plan per trade, keeping mcolThrottleTrades keyed by CreateKey in step
' with what was submitted.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System.Collections.Generic

Imports DravoNo
Imports DravoNo.modMain
Imports DravoNo.modLocalize
Imports DravoNo.mxcC1TrueDBGrid

Imports VTUtility100
Imports VTUtility100.modUtilityMain

Imports EvveRen
Imports EvveRen.modBrokerageUtility

#If DEBUG Then
Imports VTReportingEngine100.CLogUtils
Imports CLogUtils = VTReportingEngine100.CLogUtils
#Else
Imports EvveRen.CLogUtils
#End If

Imports VTCore100.modStatus
Imports VTCore100.modLists
Imports VTCore100.modProperties
Imports VTCore100.clsIndicantNode
Imports VTCore100.clsBoundsNode
Imports VTCore100.clsEvent

Imports VTVBA100.VBABase
Imports VTVBA100.VBA
Imports VTVBA100.modVBA

Partial Public Class CTradePlanManager
    Implements ITradePlanManager
    Implements IOrderEventsNotify      'We need notification for orderstatus changes
    Implements IPositionEventsNotify   'We need notification for positionstatus changes
    Implements IOTDataNotify          'We use data driven events for EOD testing
    Implements IOTDataNotifyTicks   'We use data driven events for InTrade
    Implements INSAnalyzeNotify      'We need notification of indicant changes

#Region "TradeQuick Trade Plan Events"

    ''' <summary>
    ''' Tears down the Quick Trade window when its session ends; it does nothing if the form
    ''' reference is already Nothing.
    ''' </summary>
    Private Sub moTradeQuick_SessionClosed() Handles moTradeQuick.OnSessionClosed
        Const sPROCEDURE As String = "SessionClosed()"
        Dim oForm As Form
        Dim sSymbol As String
        Dim sExchange As String
        Dim sCountry As String
        Dim nSymbolType As enuSymbolType
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim sMsg As String = String.Empty

        Try

            If Not moTradeQuick Is Nothing Then
                ' The symbol, exchange, country and type must be read here, before Shutdown and
                ' the Nothing assignment, because the UnNotify and RefreshChart calls below need
                ' them after the form is gone.
                moTradeQuick.GetSymbolPC(sSymbol, sExchange, sCountry, nSymbolType, nPeriodicity, nCompression)

                'Hide this form.
                moTradeQuick.Hide()

                'unload all subforms
                For Each oForm In moTradeQuick.OwnedForms
                    ' Closing a form can change OwnedForms while this loop still walks it.
                    oForm.Close()
                Next

                ' After Shutdown the field is cleared so that later Nothing checks treat the Quick
                ' Trade window as closed.
                moTradeQuick.Shutdown()
                moTradeQuick = Nothing

                'Un-notify datamanager for periodic data for this symbol

                moDataManager.UnNotify(sSymbol, sExchange, sCountry, nSymbolType, Me)
                ' The chart is redrawn so that it no longer shows what the closed window drew.
                moOTUtility.RefreshChart(sSymbol, sExchange, sCountry, nSymbolType)
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            ' Err.Number and Err.Description are filled from the caught exception. The native
            ' information that the filter wrote to sMsg is appended after the managed stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' When the Trade Manager form is disposed, a fresh instance is placed in moTradeManagerCopy so
    ''' that a usable form object is ready for the next open.
    ''' </summary>
    Private Sub moTradeManager_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTradeManager.Disposed
        Const sPROCEDURE As String = "frmTradeManager_Disposed()"
        Dim sMsg As String = String.Empty

        Try
            moTradeManagerCopy = Nothing
            ' The old reference is cleared first, then replaced by a new, unshown frmTradeManager.
            moTradeManagerCopy = New frmTradeManager

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Validation request from the Trade Manager. The result goes back through the ByRef nError and
    ''' sError, which ValidateTradePlan fills.
    ''' </summary>
    Private Sub moTradeManager_OnValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) Handles moTradeManager.OnValidateTradePlan
        Const sPROCEDURE As String = "moTradeManager_OnValidateTradePlan()"
        Dim sMsg As String = String.Empty

        Try
            ' If the call throws and the filter catches it, nError and sError keep whatever values
            ' the caller passed in.
            ValidateTradePlan(oTradePlan, oOrderSupport, True, nError, sError)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the user submits the plan shown in the Trade Manager.
    ''' </summary>
    Private Sub moTradeManager_SubmitPlan() Handles moTradeManager.OnSubmitPlan
        Const sPROCEDURE As String = "moTradeManager_SubmitPlan()"
        Dim oPlan As ITradePlan
        Dim bPlans As Boolean
        Dim sMsg As String = String.Empty

        Try
            Dim oOrder As ITradePlanOrder

            ' GetValues fills oPlan (and bPlans) from the form. The steps below assume oPlan is
            ' not Nothing.
            moTradeManager.GetValues(oPlan, bPlans)

            'Save the automatic order type selected on Trade Manager for this Trade Plan
            If Not oPlan.Started AndAlso oPlan.UnderlyerLegID >= 0 Then
                ' The order type is remembered only for a plan that has not started and has an
                ' underlyer leg, that is, a non-negative UnderlyerLegID. The first order of that
                ' leg decides the type kept in mnAutomaticOrderType for later automatic orders.
                oOrder = oPlan.FirstOrder(oPlan.UnderlyerLegID)
                ' If the leg has no orders, the previously stored type is kept.
                If Not oOrder Is Nothing Then mnAutomaticOrderType = oOrder.OrderType
            End If

            'Ensure plan is notified of trade/position changes
            'Do not disable TP
            StartTradePlan(oPlan, False, True)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a plan from a named template for the Trade Manager. bCopyLongPlan is returned to the
    ''' caller and comes from the template's CopyLong setting.
    ''' </summary>
    Private Sub moTradeManager_LoadTemplate(ByVal sTemplate As String, ByVal sProfile As String, ByVal bLong As Boolean, ByVal dLastClose As Double, ByRef bCopyLongPlan As Boolean) Handles moTradeManager.OnLoadTemplate
        Const sPROCEDURE As String = "moTradeManager_LoadTemplate()"
        Dim oTemplate As ITradePlanTemplate
        Dim oPlan As ITradePlan
        Dim sMsg As String = String.Empty

        Try
            ' The busy cursor is set before the inner Try so that its Finally always restores it,
            ' even when a step throws.
            If Not goMouse Is Nothing Then goMouse.Busy()
            Try
                ' If no template by this name is found, nothing is changed, and bCopyLongPlan
                ' keeps the value the caller passed.
                oTemplate = TradePlanTemplate(sTemplate)

                If Not oTemplate Is Nothing Then

                    ' bLong picks which side of the template is used. For example, bLong = False
                    ' takes ShortPlan.
                    bCopyLongPlan = oTemplate.CopyLong

                    If bLong Then
                        'Return Long template
                        oPlan = oTemplate.LongPlan
                    Else
                        'Return Short template
                        oPlan = oTemplate.ShortPlan
                    End If

                    'Assign SymbolType from Setup dialog to the plan
                    oPlan.SymbolType = moTradeManager.SymbolType

                    'New TradePlan feature to create spreads on the fly from a regular drawing template
                    CreateSpreadPlan(oPlan, False)

                    'translate template(underlying) tradeplan into actual(OC)
                    'positions, tradelevels, orders, stops etc.
                    TranslatePlan(oPlan)

                    'Ensure units match values on the form from Range trading.
                    EnsureActualPriceUnit(oPlan, dLastClose)

                    ' Each step above works on the same oPlan object: the symbol type from the
                    ' form is set first, then the spread plan is created, then the plan is
                    ' translated and its price units are set from dLastClose. Only after that is
                    ' the finished plan pushed back to the form.
                    moTradeManager.UpdateTradePlan(oPlan, bCopyLongPlan, True, False)

                    'Refresh the chart so that the TradePlan is shown
                    'Necessary because TYPEDATACHANGED event is not fired last bar tickdata changes
                    moOTUtility.RefreshChart(oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType)
                End If

            Finally
                ' Restores the cursor whether or not the template was found or a step failed.
                If Not goMouse Is Nothing Then goMouse.Done()
            End Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the Trade Manager ask whether a plan can be attached to an existing position for oDP.
    ''' oTradePlan and bApplied come back ByRef.
    ''' </summary>
    Private Sub moTradeManager_OnPositionCheck(ByVal oDP As CNSDPBase, ByRef oTradePlan As ITradePlan, ByRef bApplied As Boolean) Handles moTradeManager.OnPositionCheck
        Const sPROCEDURE As String = "moTradeManager_OnPositionCheck()"
        Dim sMsg As String = String.Empty

        Try
            ' Reset first so that the caller reads False if ApplyTradePlanToPosition throws before
            ' setting it.
            bApplied = False

            'Delegator for applying a Trade Plan to positions (like finding an already existing position when adding a via Trade Manager)
            ApplyTradePlanToPosition(oDP, oTradePlan, bApplied)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clones a plan for the Trade Manager, using the shared stop collection and utility object.
    ''' </summary>
    Private Sub moTradeManager_OnCloneTradePlan(ByVal oSourcePlan As ITradePlan, ByRef oClone As ITradePlan) Handles moTradeManager.OnCloneTradePlan
        Const sPROCEDURE As String = "moTradeManager_OnCloneTradePlan()"
        Dim sMsg As String = String.Empty

        Try
            ' If Clone throws and the filter catches it, oClone keeps its incoming value.
            oClone = oSourcePlan.Clone(mcolAllStops, moOTUtility)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens Quick Trade for oDP. It edits the active plan for the default account and symbol when
    ''' one exists; otherwise it creates a new Buy plan.
    ''' </summary>
    Private Sub moTradeManager_OnViewQuickTrade(ByVal oDP As CNSDPBase) Handles moTradeManager.OnViewQuickTrade
        Const sPROCEDURE As String = "moTradeManager_OnViewQuickTrade()"
        Dim dt As Date
        Dim dLast As Double
        Dim nBars As Integer
        Dim sError As String
        Dim sMsg As String = String.Empty

        Try
            ' The busy cursor is paired with Done in the inner Finally, which also runs on the
            ' early Exit Sub below.
            If Not goMouse Is Nothing Then goMouse.Busy()

            Try
                ' Closes any open Trade Manager session first by calling its session-closed
                ' handler directly, so both windows are not working on plans at once.
                If Not moTradeManager Is Nothing Then moTradeManager_SessionClosed()

                ' Existing-plan lookup by default account name plus symbol, country, exchange and
                ' symbol type.
                If HasActiveTradePlan(moClient.DefaultAccount.AccountName, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType) Then
                    ' When the edit fails, the message box appears only if the edit returned a
                    ' non-empty error text. A failure with an empty sError returns silently.
                    If Not EditTradePlanInternal(moClient.DefaultAccount.AccountName, oDP, 0.0, False, enuTradeInterface.QuickTrade, sError) Then
                        If Len(sError) > 0 Then MsgBox(sError, MsgBoxStyle.Information, TL("Could not edit Trade Plan!"))
                        Exit Sub
                    End If
                Else
                    ' Last bar count, time and last price are fetched first, because the new plan
                    ' is created from nBars and dLast.
                    moDataManager.GetLastBarInfo(oDP, False, nBars, dt, dLast)
                    ' A new plan starts as a Buy with the current profile and the QuickTrade
                    ' interface. As with the edit branch, an empty sError means no message box is
                    ' shown.
                    If Not CreateTradePlanInternal(oDP, nBars, dLast, IOrder.enuOrderAction.Buy, moOTUtility.ProfileName, False, enuTradeInterface.QuickTrade, False, sError) Then
                        If Len(sError) > 0 Then MsgBox(sError, MsgBoxStyle.Information, TL("Could not create or edit Trade Plan!"))
                    End If
                End If

            Finally
                If Not goMouse Is Nothing Then goMouse.Done()
            End Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Tears down the Trade Manager window. It is raised by the form and is also called directly
    ''' from moTradeManager_OnViewQuickTrade.
    ''' </summary>
    Private Sub moTradeManager_SessionClosed() Handles moTradeManager.OnSessionClosed
        Const sPROCEDURE As String = "moTradeManager_SessionClosed()"
        Dim oForm As Form
        Dim oChart As IOTGraph
        Dim sSymbol As String
        Dim sExchange As String
        Dim sCountry As String
        Dim nSymbolType As enuSymbolType
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim sMsg As String = String.Empty

        Try
            If Not moTradeManager Is Nothing Then

                ' The symbol and period values are read before the form is shut down. The option
                ' finder branch below may overwrite them before UnNotify and RefreshChart use
                ' them.
                moTradeManager.GetSymbolPC(sSymbol, sExchange, sCountry, nSymbolType, nPeriodicity, nCompression)

                'Hide this form.
                moTradeManager.Hide()

                'unload all subforms
                For Each oForm In moTradeManager.OwnedForms
                    oForm.Close()
                Next

                ' The option finder chart and commission handling run only when the options module
                ' is authorized.
                If goSecurity.AuthorizedOptionsModule Then
                    'Release Option Finder's "primary" chart which is owned by TM, when TM is closed
                    oChart = moTradeManager.ctlOptionFinder.Graph
                    If Not oChart Is Nothing Then
                        If Not oChart.GetTag Is Nothing Then
                            ' The option finder's chart is deleted only when its tag is present
                            ' and converts to a non-zero integer. That graph is looked up with the
                            ' option finder's own symbol and period.
                            If CInt(oChart.GetTag) Then
                                moTradeManager.ctlOptionFinder.GetSymbolPC(sSymbol, sExchange, sCountry, nSymbolType, nPeriodicity, nCompression)
                                moOTUtility.DeleteGraph(sSymbol, sExchange, sCountry, nSymbolType, nPeriodicity, nCompression, oChart)
                            End If
                        End If
                    End If
                    'Disable Commission calculations when TradeManager is closed
                    mfCurveCommissions = 0.0!
                End If

                ' Shutdown happens after the owned forms are closed and the option chart is
                ' released, and before the reference is cleared.
                moTradeManager.Shutdown()


                moTradeManager = Nothing

                'Un-notify datamanager for periodic data for this symbol
                moDataManager.UnNotify(sSymbol, sExchange, sCountry, nSymbolType, Me)
                ' Unregisters this manager from the data manager for the symbol values held at
                ' this point and redraws that chart without the closed window's plan.
                moOTUtility.RefreshChart(sSymbol, sExchange, sCountry, nSymbolType)
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

#End Region

#Region "TradePlanSetupRemote Events"

    ''' <summary>
    ''' Keeps a fresh frmTradePlanSetupRemote in moTradePlanRemoteCopy once the current remote setup
    ''' form has been disposed.
    ''' </summary>
    Private Sub moTradePlanRemote_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTradePlanRemote.Disposed
        Const sPROCEDURE As String = "frmTradePlanSetup_Disposed()"
        Dim sMsg As String = String.Empty

        Try
            moTradePlanRemoteCopy = Nothing
            moTradePlanRemoteCopy = New frmTradePlanSetupRemote

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Finishes the remote setup dialog. On OK, the entered template becomes a running plan; in
    ''' every case, the form is then shut down and the chart refreshed.
    ''' </summary>
    Private Sub moTradePlanRemote_OnSessionClosed() Handles moTradePlanRemote.OnSessionClosed
        Const sPROCEDURE As String = "moTPSetupRemoteSessionClosed()"
        Dim oEnteredPlan As ITradePlan
        Dim oTemplate As ITradePlan      'This is the enetered template
        Dim nError As ITradePlan.enuValidationError
        Dim sMessage As String
        Dim dQuantity As Single
        Dim sMsg As String = String.Empty

        Try
            'If first time the form is being shutdown is not from a user "ok" click then strange.. ignore this
            If moTradePlanRemote Is Nothing Then Exit Sub
            ' Quantity and template are read from the form before it is shut down below.
            moTradePlanRemote.GetValues(dQuantity, oTemplate)

            ' Only an OK result creates a plan; any other result goes straight to shutdown.
            If moTradePlanRemote.DialogResult = DialogResult.OK Then

                'Add plan to symboltradeplans
                oEnteredPlan = oTemplate.Clone(mcolAllStops, moOTUtility)
                ' The plan is cloned from the template, so the form's template object is not
                ' itself started. The clone then takes the entered quantity.
                oEnteredPlan.InitialQuantity = dQuantity

                'Do not validate position check; leave this up to StartTradePlan()
                'otherwise TPLegs could be added redundantly
                Call moTradeManager_OnValidateTradePlan(oEnteredPlan, moClient.OrderSupport, nError, sMessage)

                ' Validation reuses the Trade Manager handler, so its results come back in nError
                ' and sMessage. Only enuValidationError.None starts the plan; any other code shows
                ' sMessage to the user instead.
                If nError = ITradePlan.enuValidationError.None Then
                    'When Starting a TradePlan, do not disable TP, 
                    'we do not expect a TradePlan exists for this symbol yet (up to version 1.0.6749.0, did not expect a TradePlan from a prior position)
                    'But even so, it there exists a prior TradePlan, actually disabling TP here would comply with setting
                    StartTradePlan(oEnteredPlan, False, False)
                Else
                    MsgBox(sMessage, MsgBoxStyle.Information, TL("Invalid Trade Plan"))
                End If
            End If

            ' Runs after either outcome, so the form is always shut down and released once this
            ' handler gets past the Nothing check.
            moTradePlanRemote.Shutdown() 'flag that form is gone and unload it
            moTradePlanRemote = Nothing
            ' oTemplate was read from the form before the shutdown, so its symbol is still
            ' available here for the chart refresh.
            moOTUtility.RefreshChart(oTemplate.Symbol, oTemplate.Country, oTemplate.Exchange, oTemplate.SymbolType)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the plan shown in the remote setup form for the long or short side of a named
    ''' template, keeping the existing plan's symbol and period.
    ''' </summary>
    Private Sub moTradePlanRemote_OnTemplateLoad(ByVal sTemplate As String, ByVal sProfileName As String, ByVal bLong As Boolean) Handles moTradePlanRemote.OnTemplateLoad
        Const sPROCEDURE As String = "TemplateLoad()"
        Dim oExistingPlan As ITradePlan
        Dim oTemplate As ITradePlanTemplate
        Dim oNewPlan As ITradePlan
        Dim sMsg As String = String.Empty

        Try
            goMouse.Busy()
            Try
            ' The current plan is captured first, because its identity fields are copied onto the
            ' new plan below.
            oExistingPlan = moTradePlanRemote.TradePlan

            oTemplate = TradePlanTemplate(sTemplate) 'This loads the template file to class level var
            ' With no such template the form keeps its current plan. Exit Sub still runs the
            ' Finally, so the cursor is restored.
            If oTemplate Is Nothing Then Exit Sub

            If bLong Then
                oNewPlan = oTemplate.LongPlan
            Else
                oNewPlan = oTemplate.ShortPlan
            End If
            ' The template plan carries no symbol of its own here. It takes the default account,
            ' and the symbol, country, exchange, type, periodicity and compression of the plan it
            ' replaces.
            oNewPlan.AccountName = moClient.DefaultAccount.AccountName
            oNewPlan.Symbol = oExistingPlan.Symbol
            oNewPlan.Country = oExistingPlan.Country
            oNewPlan.Exchange = oExistingPlan.Exchange
            oNewPlan.SymbolType = oExistingPlan.SymbolType
            oNewPlan.Periodicity = oExistingPlan.Periodicity
            oNewPlan.Compression = oExistingPlan.Compression

            'TradePlanRemote version 11 special case
            oNewPlan.TPExchange = oExistingPlan.TPExchange

            ' Assigning back to the form's TradePlan property is what shows the new plan in the
            ' dialog.
            moTradePlanRemote.TradePlan = oNewPlan

            'Refresh the chart so that the TradePlan is shown
            'Necessary because TYPEDATACHANGED event is not fired last bar tickdata changes
            moOTUtility.RefreshChart(oNewPlan.Symbol, oNewPlan.Country, oNewPlan.Exchange, oNewPlan.SymbolType)

            Finally
                ' Always runs, including on the early exit when no template is found.
                goMouse.Done()
            End Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub
#End Region

#Region "Trade Throttle"
    ''' <summary>
    ''' Handles Trade Throttle's request. With bCloseTrades it closes each listed position;
    ''' otherwise it opens each trade through a trade plan built from the selection in the
    ''' throttle's plan combo. Both paths end with RefreshTradeThrottle.
    ''' </summary>
    Private Sub moTradeThrottle_OnSubmitOrders(ByVal colTrades As Generic.SortedList(Of String, TypeThrottleTrade), ByVal bCloseTrades As Boolean) Handles moTradeThrottle.OnSubmitOrders
        Dim sMsg As String = String.Empty
        'Attempt to submit trades requested by tradeThrottle
        'For each trade, we must still apply an 'template' or 'SMA' TradePlan,
        Try
            Dim sBars As String
            Dim dLast As Double
            Dim nBars As Integer
            Dim dt As Date
            Dim nSubmitted As Integer
            Dim nBP As Integer
            Dim sMessage As String

            'If user choose to close Throttle trades
            If bCloseTrades Then

                ' For closing, a Nothing or empty list only writes a no-trades line to the
                ' throttle log.
                If Not colTrades Is Nothing AndAlso colTrades.Count <> 0 Then

                    LogTradeThrottle(String.Format(vbNewLine + "--- Close Throttle Trades: {0}.", goBrokerManager.DefaultBroker.DefaultAccount.AccountName), True, TRADE_THROTTLE_LOG)

                    For nIdx As Integer = 0 To colTrades.Count - 1
                        Dim tTrade As TypeThrottleTrade = colTrades.Values(nIdx)
                        'Close position
                        If goBrokerManager.DefaultBroker.CloseEntirePosition(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, tTrade.oSymbol.sSymbol, tTrade.oSymbol.sCountry, tTrade.oSymbol.sExchange, tTrade.oSymbol.nSymbolType, False, sMessage) Then

                            ' On a successful close, the trade's key is removed from
                            ' mcolThrottleTrades so the throttle no longer tracks it. The
                            ' ContainsKey check makes this a no-op for trades it never held.
                            Dim sKey As String = CreateKey(tTrade)

                            If mcolThrottleTrades.ContainsKey(sKey) Then
                                mcolThrottleTrades.Remove(sKey)
                            End If

                            LogIt(String.Format("{0}, {1}: Position closed via Trade Throttle.", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange), CLogUtils.enuLogFrequency.FREQ_60SECS)
                            LogTradeThrottle(String.Format("{0}, {1}: Closing Position", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange), False, TRADE_THROTTLE_LOG)
                        Else
                            ' A failed close leaves the key in mcolThrottleTrades. The broker's
                            ' message is written to both logs.
                            LogIt(String.Format("{0}, {1}: Trade Throttle failed to close Position; Error: {2}.", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, sMessage), CLogUtils.enuLogFrequency.FREQ_60SECS)
                            LogTradeThrottle(String.Format("{0}, {1}: Closing Position failed: {2}", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, sMessage), False, TRADE_THROTTLE_LOG)
                        End If
                    Next

                Else
                    LogTradeThrottle(String.Format(vbNewLine + "--- Close Throttle Trades: No trades found.", goBrokerManager.DefaultBroker.DefaultAccount.AccountName), True, TRADE_THROTTLE_LOG)
                End If

            Else

                ' sBars labels the submitted trades with a timestamp: the wall clock in Redirected
                ' mode, otherwise the application time goOTGlobals.OT_Now.
                If goGlobals.Mode = enuMode.Redirected Then
                    sBars = "Throttle " & Now.ToString
                Else
                    sBars = "Throttle " & goGlobals.OT_Now.ToString
                End If

                Dim sProfile As String = moOTUtility.ProfileName

                Dim nPeriodicity As enuPeriodicity
                Dim nCompression As Short
                ' Every throttle trade uses the current periodicity and compression, both to fetch
                ' its data packet and in the trade record.
                moOTUtility.GetCurrentPC(nPeriodicity, nCompression)

                ' For a non-time-based periodicity, nothing is submitted unless NTBTradingApproved
                ' returns True.
                If CPeriod.IsNonTimeBased(nPeriodicity) AndAlso Not NTBTradingApproved() Then
                    Exit Sub
                End If

                LogTradeThrottle(String.Format("--- Submit Orders; Broker: {0}, Account: {1}, Current BP: {2}.", goBrokerManager.DefaultBroker.Broker, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, goBrokerManager.DefaultBroker.DefaultAccount.CurrentBP), True, TRADE_THROTTLE_LOG)

                'User choose to submit trades
                For Each tTrade As TypeThrottleTrade In colTrades.Values
                    Dim sKey As String = CreateKey(tTrade)

                    'Get DataPacket for this symbol
                    Dim oDP As CNSDPBase = moDataManager.GetDP(tTrade.oSymbol.sSymbol, tTrade.oSymbol.sCountry, tTrade.oSymbol.sExchange, tTrade.oSymbol.nSymbolType, nPeriodicity, nCompression)
                    ' Trades whose data packet is missing or has no records are skipped without a
                    ' log entry or a trade record.
                    If Not oDP Is Nothing AndAlso oDP.NumRec > 0 Then
                        'Get last close for this symbol
                        moDataManager.GetLastBarInfo(oDP, True, nBars, dt, dLast)

                        ' bLong maps to BuyToOpen, and anything else maps to SellShortToOpen. The
                        ' logs later print these as Buy or Sell.
                        Dim nAction As IOrder.enuOrderAction = CType(IIf(tTrade.bLong, IOrder.enuOrderAction.BuyToOpen, IOrder.enuOrderAction.SellShortToOpen), IOrder.enuOrderAction)

                        'Create Throttle trade plans
                        Dim oTradePlanTemplate As ITradePlanTemplate
                        Dim sTradeplanName As String
                        ' The combo picks the template. NO_TRADEPLAN builds one from the trade
                        ' itself. STRATEGY_TRADEPLAN loads the signal template for this symbol and
                        ' period and falls back to msDefaultTemplate. Any other entry is a
                        ' template name.
                        If moTradeThrottle.cmbTradeplan.SelectedItem.ToString = NO_TRADEPLAN Then
                            sTradeplanName = "None"
                            oTradePlanTemplate = CreateThrottleTradePlanNone(oDP, tTrade)
                        ElseIf moTradeThrottle.cmbTradeplan.SelectedItem.ToString = STRATEGY_TRADEPLAN Then
                            oTradePlanTemplate = LoadSignalTemplate(sProfile, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression)
                            If oTradePlanTemplate Is Nothing Then
                                oTradePlanTemplate = TradePlanTemplate(msDefaultTemplate)
                            End If
                            ' When no template could be loaded, the log name is the default
                            ' template name rather than a loaded template's name.
                            sTradeplanName = If(oTradePlanTemplate Is Nothing, msDefaultTemplate, oTradePlanTemplate.TemplateName)
                        Else    'Trade plan from template combo box
                            oTradePlanTemplate = TradePlanTemplate(moTradeThrottle.cmbTradeplan.SelectedItem.ToString)
                            sTradeplanName = If(oTradePlanTemplate Is Nothing, moTradeThrottle.cmbTradeplan.SelectedItem.ToString, oTradePlanTemplate.TemplateName)
                        End If

                        ' The trade is recorded in mcolThrottleTrades under sKey before the plan
                        ' is submitted; the failure branch below removes it again.
                        AddThrottleTrade(goBrokerManager.DefaultBroker.Broker, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, tTrade.oSymbol, oDP, nPeriodicity, nCompression, sBars, tTrade.nQuantity, dLast, nAction, tTrade.dFundsNeeded, tTrade.dMargin, sKey, False, mcolThrottleTrades, nSubmitted, nBP)
                        ' The plan is created for the default account with the trade's action and
                        ' quantity. On failure, sMessage carries the reason into both logs.
                        If CreateThrottleTradePlanAuto(oDP, nBars, dLast, sProfile, oTradePlanTemplate, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, nAction, tTrade.nQuantity, False, sMessage) Then
                            LogIt(String.Format("{0}, {1}: Trade Plan ({2}) submitted via Trade Throttle; Action: {3}, Quantity: {4}, Last: {5}.", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, sTradeplanName, IIf(nAction = IOrder.enuOrderAction.BuyToOpen, "Buy", "Sell"), tTrade.nQuantity, dLast), CLogUtils.enuLogFrequency.FREQ_60SECS)
                            LogTradeThrottle(String.Format("{0}, {1}: Trade Plan ({2}) submitted via Trade Throttle; Action: {3}, Quantity: {4}, Last: {5}.", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, sTradeplanName, IIf(nAction = IOrder.enuOrderAction.BuyToOpen, "Buy", "Sell"), tTrade.nQuantity, dLast), False, TRADE_THROTTLE_LOG)
                        Else
                            'Remove any unsubmitted trade.
                            mcolThrottleTrades.Remove(sKey)

                            ' Failure is logged with the same fields as success, plus the error
                            ' text.
                            LogIt(String.Format("{0}, {1}: Trade Throttle failed to submit Trade Plan ({2}); Action: {3}, Quantity: {4}, Last: {5}, Error: {6}.", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, sTradeplanName, IIf(nAction = IOrder.enuOrderAction.BuyToOpen, "Buy", "Sell"), tTrade.nQuantity, dLast, sMessage), CLogUtils.enuLogFrequency.FREQ_60SECS)
                            LogTradeThrottle(String.Format("{0}, {1}: Trade Throttle failed to submit Trade Plan ({2}); Action: {3}, Quantity: {4}, Last: {5}, Error: {6}.", tTrade.oSymbol.sSymbol, tTrade.oSymbol.sExchange, sTradeplanName, IIf(nAction = IOrder.enuOrderAction.BuyToOpen, "Buy", "Sell"), tTrade.nQuantity, dLast, sMessage), False, TRADE_THROTTLE_LOG)
                        End If
                    End If

                Next tTrade

            End If

            ' Runs after either branch so the throttle window reflects closed or added trades.
            RefreshTradeThrottle()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the key used in mcolThrottleTrades from the trade's broker, account, symbol, country,
    ''' exchange and symbol type, using CTradePlanUtils.CreateKey.
    ''' </summary>
    Private Function CreateKey(ByVal tTrade As TypeThrottleTrade) As String
        Return CTradePlanUtils.CreateKey(tTrade.sBroker, tTrade.sAccount, tTrade.oSymbol.sSymbol, tTrade.oSymbol.sCountry, tTrade.oSymbol.sExchange, tTrade.oSymbol.nSymbolType)
    End Function

    ''' <summary>
    ''' Splits a key into broker, account, symbol, country, exchange and symbol type, returned
    ''' through the ByRef arguments.
    ''' </summary>
    Private Sub ReverseKey(
                    ByVal sKey As String,
                    ByRef sBroker As String,
                    ByRef sAccount As String,
                    ByRef sSymbol As String,
                    ByRef sCountry As String,
                    ByRef sExchange As String,
                    ByRef nSymbolType As enuSymbolType)

        ' The key must hold at least six semicolon-separated fields in this order; fewer throws
        ' IndexOutOfRangeException. For example, "B;A;S;C;E;1" gives broker B, account A, symbol
        ' S, country C, exchange E and type 1.
        Dim sKeys() As String = sKey.Split(";"c)
        sBroker = sKeys(0)
        sAccount = sKeys(1)
        sSymbol = sKeys(2)
        sCountry = sKeys(3)
        sExchange = sKeys(4)
        ' With Option Strict Off, CType converts the sixth field as a number into the enum. Text
        ' that is not numeric throws.
        nSymbolType = CType(sKeys(5), enuSymbolType)

    End Sub

#End Region


End Class  'CTradePlanManager
