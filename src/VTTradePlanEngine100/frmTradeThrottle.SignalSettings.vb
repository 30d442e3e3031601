' Handles the signal-settings side of the trade throttle form, where each edit either triggers a
' recompute through OnUpdateTradeThrottlePotential or, once mbReadyToSubmit is set (the
' order-entry view), goes straight into ctlThrottleOrders. The shared flags mbInitializing and
' mbReadyToSubmit, plus ValidateUI, gate most handlers. Signal priority is kept as one-letter
' codes in msPriority, and the order of those letters matches the vertical stacking of five
' panels. Label clicks pick msSelectedSignal, and the up/down buttons swap adjacent panels and
' letters. A timer refreshes throttle data when flagged, and SetTradeUI flips between the throttle
' controls and the order grid. Every event handler logs exceptions that pass
' FilterNativeException.
#Region " Imports "
Option Strict On
Option Explicit On

Imports DravoNo.modConstants
Imports VTUtility100.modUtilityMain
Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports EvveRen.CDBUtils

Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Linq
Imports System.Runtime.InteropServices
#End Region

Partial Friend Class frmTradeThrottle
	Inherits DravoNo.frmBase

#Region " Events, Grid Signals "

	''' <summary>
	''' Runs on every keystroke. An empty field is skipped so that ValidateUI and CSng never see
	''' blank text. In order-entry view only the NumericUpDown acts, re-applying its value as the
	''' percent allocation. Keystrokes in the two text boxes fall through to the recompute event
	''' even in that view.
	''' </summary>
	Private Sub txt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtGroupSignals.KeyUp, txtInBars.KeyUp, nudBPperTrade.KeyUp
		Dim lsMessage As String = String.Empty

		Dim bIsNumericUpDown As Boolean

		Try

			If mbInitializing = True Then Exit Sub

			' Any sender that is not a TextBox is treated as the NumericUpDown, which holds for
			' the three controls this handler is wired to.
			If TypeOf (sender) Is TextBox Then
				If CType(sender, TextBox).Text.Length = 0 Then Exit Sub
			Else
				If CType(sender, NumericUpDown).Text.Length = 0 Then Exit Sub
				bIsNumericUpDown = True
			End If

			If ValidateUI() = False Then Exit Sub

			If mbReadyToSubmit = True Then
				If bIsNumericUpDown = True Then
					' The control text is converted with CSng, so "2.5" becomes 2.5 as the new
					' allocation percent.
					ctlThrottleOrders.ModifyPercentAllocation(CSng(nudBPperTrade.Text))
					Exit Sub
				End If
			End If

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' Shared by every setting that affects the throttle potential. The text boxes are wired on
	''' Leave rather than on each change, so the recompute runs once per edit.
	''' </summary>
	Private Sub ctlSettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkNewSignal.CheckedChanged, chkFormingSignal.CheckedChanged, chkInSignal.CheckedChanged, chkPattern.CheckedChanged, chkReinforcingSignal.CheckedChanged, chkRequirePattern.CheckedChanged, chkRequireSignal.CheckedChanged, trkLSRatio.ValueChanged, txtInBars.Leave, chkAny.CheckedChanged, chkGroupConf.CheckedChanged, txtGroupSignals.Leave, cmbTradeplan.SelectedIndexChanged
		Dim lsMessage As String = String.Empty

		Try

			If mbInitializing = True Then Exit Sub

			If ValidateUI() = False Then Exit Sub

			' The checkbox and then the form are repainted before the event is raised, so the new
			' state is drawn before the event's handlers run.
			If TypeOf sender Is CheckBox Then
				CType(sender, CheckBox).Refresh()
			End If
			Refresh()

			'Do nothing if in throttle mode
			If mbReadyToSubmit = True Then Exit Sub

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' Covers clicks on the spinner arrows, which change the value without a key press and so never
	''' reach txt_KeyUp.
	''' </summary>
	Private Sub nudBPperTrade_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBPperTrade.MouseUp

		Dim lsMessage As String = String.Empty

		Try

			If mbInitializing = True Then Exit Sub
			If ValidateUI() = False Then Exit Sub

			'if throttle all orders
			If mbReadyToSubmit = True Then
				ctlThrottleOrders.ModifyPercentAllocation(CSng(nudBPperTrade.Text))
				Exit Sub
			End If

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

#End Region


	''' <summary>
	''' Highlights the clicked label and records its one-letter code in msSelectedSignal. The "In"
	''' label and the "bars" label act as a pair: clicking either highlights both and maps to "I".
	''' Any other label uses its first character, so a label reading "Forming" gives "F".
	''' </summary>
	Private Sub ctl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblForming.Click, lblNew.Click, lblReinforcing.Click, lblPatterns.Click, lblInSignal.Click, lblBars.Click
		Dim lsMessage As String = String.Empty

		Try
			lblNew.BackColor = Control.DefaultBackColor
			lblForming.BackColor = Control.DefaultBackColor
			lblInSignal.BackColor = Control.DefaultBackColor
			lblBars.BackColor = Control.DefaultBackColor
			lblReinforcing.BackColor = Control.DefaultBackColor
			lblPatterns.BackColor = Control.DefaultBackColor

			' Every label is reset first so that only the current selection stays gray.
			CType(sender, Label).BackColor = Color.Gray

			If CType(sender, Label).Text.StartsWith("In") Then
				lblBars.BackColor = Color.Gray
				msSelectedSignal = "I"
			ElseIf CType(sender, Label).Text.StartsWith("bars") Then
				lblInSignal.BackColor = Color.Gray
				msSelectedSignal = "I"
			Else
				msSelectedSignal = CStr(CType(sender, Label).Text.First())
			End If

			cmdUp.Enabled = True
			cmdDown.Enabled = True

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' Clears the selection when a label loses focus. It returns early when focus moved to cmdUp or
	''' cmdDown, so the selection survives until the button's Click handler reads it.
	''' </summary>
	Private Sub ctl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblForming.LostFocus, lblNew.LostFocus, lblReinforcing.LostFocus, lblPatterns.LostFocus, lblInSignal.LostFocus
		Dim lsMessage As String = String.Empty

		Try

			If cmdUp.Focused = True Then Exit Sub
			If cmdDown.Focused = True Then Exit Sub

			CType(sender, Label).BackColor = Control.DefaultBackColor

			If CType(sender, Label).Text.StartsWith("In") Then
				lblBars.BackColor = Control.DefaultBackColor
			End If

			cmdUp.Enabled = False
			cmdDown.Enabled = False

			msSelectedSignal = ""
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' Serves both buttons and moves the selected signal one place in msPriority. Example: with
	''' "NFRIC" and "R" selected (index 2), Up picks neighbour "F" at index 1, and the panels trade
	''' Top values. The string then goes Replace to "NRRIC", Remove(2,1) to "NRIC" and Insert(2,"F")
	''' to "NRFIC". This relies on each letter appearing once in msPriority.
	''' </summary>
	Private Sub cmdUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUp.Click, cmdDown.Click
		Dim lsMessage As String = String.Empty
		Dim lbUpClicked As Boolean
		Dim lnIndex As Integer
		Dim lnTop As Integer

		Try

			If msSelectedSignal = "" Then Exit Sub

			lnIndex = msPriority.IndexOf(msSelectedSignal)
			' A selection whose letter is not in msPriority is ignored.
			If lnIndex < 0 Then Exit Sub

			lbUpClicked = (sender Is cmdUp)

			If lbUpClicked = True Then
				' Up is a no-op on the first entry, and Down is a no-op on the last.
				If lnIndex = 0 Then Exit Sub
			Else
				If lnIndex = msPriority.Length - 1 Then Exit Sub
			End If

			' Determine swap panels
			Dim loPanel As Panel
			Dim lsMoveSignal As String
			Select Case msSelectedSignal
				Case "N"
					loPanel = pnlNew
				Case "F"
					loPanel = pnlForming
				Case "R"
					loPanel = pnlReinforcing
				Case "I"
					loPanel = pnlInSignal
				Case "C"
					loPanel = pnlPattern
				Case Else
					Exit Sub
			End Select

			' Picks the neighbour letter just above (Up) or just below (Down) the selected index.
			lsMoveSignal = msPriority.Substring(CInt(IIf(lbUpClicked, lnIndex - 1, lnIndex + 1)), 1)

			' The neighbour panel takes the selected panel's Top, and its old Top is kept in lnTop
			' so the selected panel can move there next.
			Select Case lsMoveSignal
				Case "N"
					lnTop = pnlNew.Top
					pnlNew.Top = loPanel.Top
				Case "F"
					lnTop = pnlForming.Top
					pnlForming.Top = loPanel.Top
				Case "R"
					lnTop = pnlReinforcing.Top
					pnlReinforcing.Top = loPanel.Top
				Case "I"
					lnTop = pnlInSignal.Top
					pnlInSignal.Top = loPanel.Top
				Case "C"
					lnTop = pnlPattern.Top
					pnlPattern.Top = loPanel.Top
			End Select

			loPanel.Top = lnTop

			' Swaps the two letters in the string so msPriority keeps matching the new panel
			' order.
			msPriority = msPriority.Replace(lsMoveSignal, msSelectedSignal)
			msPriority = msPriority.Remove(lnIndex, 1)
			msPriority = msPriority.Insert(lnIndex, lsMoveSignal)

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' In order-entry view, asks the order control to spread the total allocation under the lot and
	''' increment settings, and shows the returned value in nudBPperTrade. Otherwise the recompute
	''' event is raised first with True and then with False, unlike the other handlers, which pass
	''' only False.
	''' </summary>
	Private Sub cmdUseAvailableBP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUseAvailableBP.Click
		Dim lsMessage As String = String.Empty

		Try

			If mbInitializing = True Then Exit Sub
			If ValidateUI() = False Then Exit Sub

			'if throttle all orders
			If mbReadyToSubmit = True Then
				nudBPperTrade.Text = ctlThrottleOrders.UseAllBP(CSng(txtTotalAllocation.Text), mbTradeInIncrements, mnTradeInIncrements, mbAllowOddLots).ToString
				Exit Sub
			End If

			RaiseEvent OnUpdateTradeThrottlePotential(True)
			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' Raises the recompute with no initializing, validation or view check, unlike the other
	''' handlers.
	''' </summary>
	Private Sub chkUsePriority_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUsePriority.CheckedChanged
		Dim lsMessage As String = String.Empty

		Try

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub


	''' <summary>
	''' The six ratio labels set trkLSRatio to fixed positions from 6 (this one) down to 0 (lbl01).
	''' They are ignored while chkAny is checked.
	''' </summary>
	Private Sub lbl10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl10.Click
		Dim lsMessage As String = String.Empty

		Try
			If chkAny.Checked = True Then Exit Sub

			' Changing Value raises ValueChanged, which also runs ctlSettingsChanged. The explicit
			' raise below still fires when the slider is already at 6 and no ValueChanged occurs.
			trkLSRatio.Value = 6

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lbl31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl31.Click
		Dim lsMessage As String = String.Empty

		Try

			If chkAny.Checked = True Then Exit Sub

			trkLSRatio.Value = 5

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lbl21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl21.Click
		Dim lsMessage As String = String.Empty

		Try
			If chkAny.Checked = True Then Exit Sub

			trkLSRatio.Value = 4

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lbl11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl11.Click
		Dim lsMessage As String = String.Empty

		Try
			If chkAny.Checked = True Then Exit Sub

			trkLSRatio.Value = 3

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lbl12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl12.Click
		Dim lsMessage As String = String.Empty

		Try
			If chkAny.Checked = True Then Exit Sub

			trkLSRatio.Value = 2

			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lbl13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl13.Click
		Dim lsMessage As String = String.Empty

		Try
			If chkAny.Checked = True Then Exit Sub

			trkLSRatio.Value = 1
			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lbl01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl01.Click
		Dim lsMessage As String = String.Empty

		Try
			If chkAny.Checked = True Then Exit Sub

			trkLSRatio.Value = 0
			RaiseEvent OnUpdateTradeThrottlePotential(False)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	Private Sub lblSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSettings.Click
		Dim lsMessage As String = String.Empty
		Dim lbChokeChanged As Boolean

		Try

			' The equity-settings dialog is seeded with the current fields, and on OK the same
			' fields plus lbChokeChanged go to GetValues.
			Dim loDialog As New frmThrottleEquitySettings

			loDialog.Initialize(mbMinShortPrice, mfMinShortPrice, mbMaxBidAskSpread, mfMaxBidAskSpread, mbMaxBidAskPercent, mbMaxSharesPerTrade, mnMaxSharesPerTrade, mbTradeInIncrements, mnTradeInIncrements, mbAllowOddLots, mbTrailingChoke, mbTickChoke, mbChokeInPnts)
			loDialog.ShowDialog()

			If loDialog.DialogResult = DialogResult.OK Then
				loDialog.GetValues(mbMinShortPrice, mfMinShortPrice, mbMaxBidAskSpread, mfMaxBidAskSpread, mbMaxBidAskPercent, mbMaxSharesPerTrade, mnMaxSharesPerTrade, mbTradeInIncrements, mnTradeInIncrements, mbAllowOddLots, mbTrailingChoke, mbTickChoke, mbChokeInPnts, lbChokeChanged)

				' Status is refreshed before the potential, and the choke event fires only when
				' the dialog reports a choke change.
				RaiseEvent OnUpdateThrottleStatus()
				RaiseEvent OnUpdateTradeThrottlePotential(False)

				If lbChokeChanged = True Then
					RaiseEvent OnChokeThrottle()
				End If

				lblChokeType.Text = TL(CType(IIf(mbChokeInPnts = True, "pts", "%"), String))
				' The unit labels show "pts" when the choke is in points and "%" otherwise, both
				' passed through TL.
				lblPercent4.Text = TL(CType(IIf(mbChokeInPnts = True, "pts", "%"), String))
				lblPercent5.Text = TL(CType(IIf(mbChokeInPnts = True, "pts", "%"), String))
				lblChokeType.Text = TL(CType(IIf(mbTrailingChoke = True, "TP", "FL"), String))
			End If

			' A form shown with ShowDialog is not disposed on close, so it is released here.
			loDialog.Dispose()

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

#Region " Public Methods "

	''' <summary>
	''' Skipped in EndOfDay and FiveMin modes. mbThrottleUpdateUI works as a dirty flag: it is
	''' cleared before the refresh, so if it is set again during the refresh, the next tick
	''' refreshes again. A hidden form or a missing TradePlanManager leaves the flag set until it
	''' can run.
	''' </summary>
	Private Sub moTradeThrottleTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles moTradeThrottleTimer.Tick
		Dim lsMessage As String = String.Empty

		Try

			If goGlobals.Mode = DravoNo.enuMode.EndOfDay OrElse goGlobals.Mode = DravoNo.enuMode.FiveMin Then Exit Sub

			If mbThrottleUpdateUI = True AndAlso Me.Visible = True AndAlso Not goBrokerManager.TradePlanManager Is Nothing Then
				mbThrottleUpdateUI = False

				goBrokerManager.TradePlanManager.RefreshTradeThrottle()

				If mbReadyToSubmit = True Then
					' Last prices are pushed only while the order grid is shown.
					ctlThrottleOrders.UpdateLastPrices()
				End If

			End If

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), lsMessage)

			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & lsMessage, True)

		End Try
	End Sub

	''' <summary>
	''' Stores the data manager that SetTradeUI hands to ctlThrottleOrders, so this must be called
	''' before the view is first toggled.
	''' </summary>
	Friend Sub Initialize(ByVal oDataManager As DravoNo.IDataManager)
		moDataManager = oDataManager
	End Sub

#End Region


	''' <summary>
	''' Each call flips mbReadyToSubmit, so calls alternate between the throttle controls and the
	''' order grid. ctlThrottleOrders is re-initialized on every flip with the broker config and the
	''' default broker's account.
	''' </summary>
	Private Sub SetTradeUI(ByVal bCloseTrades As Boolean)
		'It's passed in True when handling the exit/close positions only.  Used, for example, when the market opens 
		' and the exit all option was selected.

		mbReadyToSubmit = Not mbReadyToSubmit

		lblctlThrottleOrders.Visible = mbReadyToSubmit
		ctlThrottleOrders.Visible = mbReadyToSubmit
		pnlControls.Visible = Not mbReadyToSubmit
		fraTradeThrottle.Visible = Not mbReadyToSubmit

		Dim lbIsOptionTradePlan As Boolean
		Dim loBroCfg As VTUtility100.CIni

		' The value of lbIsOptionTradePlan is taken from handlers of IsOptionTradePlan. An option
		' plan locks the plan and buying-power controls in order view.
		RaiseEvent IsOptionTradePlan(lbIsOptionTradePlan)

		If mbReadyToSubmit = True Then
			lblctlThrottleOrders.SendToBack()
		Else
			lblctlThrottleOrders.BringToFront()
		End If

		' The config object is created only to initialize the order control and is disposed right
		' after.
		loBroCfg = New VTUtility100.CIni(BrokerageDBPath, INITableName)
		ctlThrottleOrders.Initialize(loBroCfg, goBrokerManager.DefaultBroker.Broker, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, moDataManager, False, bCloseTrades)
		loBroCfg.Dispose()

		cmdTrade.Text = TL(CType(IIf(mbReadyToSubmit = True, "BACK to Throttle", "ENTER Trades"), String))
		ttMain.SetToolTip(cmdTrade, CStr(IIf(mbReadyToSubmit = True, "Return to Throttle Controls", "Enter Trades")))
		cmdClose.Visible = Not mbReadyToSubmit
		' Exit-all stays usable in order view only when that view was opened for closing trades.
		chkExitAll.Enabled = (Not mbReadyToSubmit OrElse bCloseTrades)

		' These three controls are disabled only in order view and only when closing trades or on
		' an option plan. In every other case they stay enabled.
		cmbTradeplan.Enabled = Not (mbReadyToSubmit AndAlso (bCloseTrades OrElse lbIsOptionTradePlan))
		nudBPperTrade.Enabled = Not (mbReadyToSubmit AndAlso (bCloseTrades OrElse lbIsOptionTradePlan))
		cmdUseAvailableBP.Enabled = Not (mbReadyToSubmit AndAlso (bCloseTrades OrElse lbIsOptionTradePlan))

		Refresh()
	End Sub

	''' <summary>
	''' Reorders the panels to match msPriority while reusing their existing Top positions. Example:
	''' with tops 10, 40, 70, 100, 130 and msPriority "CINFR", the result is pnlPattern 10,
	''' pnlInSignal 40, pnlNew 70, pnlForming 100, pnlReinforcing 130.
	''' </summary>
	Private Sub OrderSignalPriority()
		Dim lanTop(4) As Integer
		Dim lnTop As Integer
		Dim lsSignal As String

		lanTop(0) = pnlNew.Top
		lanTop(1) = pnlForming.Top
		lanTop(2) = pnlReinforcing.Top
		lanTop(3) = pnlInSignal.Top
		lanTop(4) = pnlPattern.Top

		' Sorting turns the five slots into top-to-bottom order, so index 0 is the highest panel
		' position.
		Array.Sort(lanTop)

		' Character i of msPriority gets the i-th highest slot, so the string must be at most five
		' characters long to stay within lanTop. A letter outside the five codes leaves its slot
		' unassigned.
		For lnTop = 0 To msPriority.Length - 1

			lsSignal = msPriority.Substring(lnTop, 1)

			Select Case lsSignal
				Case "N"
					pnlNew.Top = lanTop(lnTop)
				Case "F"
					pnlForming.Top = lanTop(lnTop)
				Case "R"
					pnlReinforcing.Top = lanTop(lnTop)
				Case "I"
					pnlInSignal.Top = lanTop(lnTop)
				Case "C"
					pnlPattern.Top = lanTop(lnTop)
			End Select

		Next
	End Sub

End Class
