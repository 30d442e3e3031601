' Holds the throttle window's button, checkbox, slider and hotkey handlers, and saves its settings
' when it closes. Each handler turns user input into events for the host: OnTradeThrottle,
' OnCloseThrottle, OnChokeThrottle, OnSubmitOrders and the status updates. They share
' mbReadyToSubmit, which picks between the arm and release paths, and mbInitializing, which
' silences the sliders and key handlers while the form loads. The hotkeys work through the
' accumulators mfLSRatio, mfTotalAllocPct and mfChokePct. The label-editing dialogs change the
' text that the slider handlers later parse, so labels are updated before any recalculation runs.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports DravoNo.modGlobal100
Imports EvveRen
Imports VTProcess100.modMain
Imports VTUtility100
Imports VTUtility100.modUtilityMain

Partial Friend Class frmTradeThrottle
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Writes every throttle setting to the INI table under INI_SECTION_THROTTLE before the window
    ''' goes. Numeric fields are parsed from their display text. A value that isn't numeric or is
    ''' out of range is not saved on this close; for example, a Max Margin of "0" or "abc" is not
    ''' saved.
    ''' </summary>
    Private Sub frmTradeThrottle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sNativeStack As String = String.Empty
        Try
            Dim Ini As CIni = New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            Ini.SaveData(INI_SECTION_THROTTLE, "Exit All", Me.chkExitAll.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Any", Me.chkAny.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Long Short Ratio", Me.trkLSRatio.Value)
            If IsNumeric(Me.lblMaxMargin.Text) AndAlso CSng(Me.lblMaxMargin.Text) > 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Max Margin", CSng(Me.lblMaxMargin.Text))
            If IsNumeric(Me.txtTotalAllocation.Text) AndAlso CSng(Me.txtTotalAllocation.Text) > 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Total Allocation", CSng(Me.txtTotalAllocation.Text))
            ' Min Choke, Choke, Bars In Trade and Group Signals accept zero, while Max Margin,
            ' Total Allocation, Max Choke and Allocation must be above zero. This matches the Min
            ' Choke dialog, whose lower limit is 0.
            If IsNumeric(Me.lblMinChoke.Text) AndAlso CSng(Me.lblMinChoke.Text) >= 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Min Choke", CSng(Me.lblMinChoke.Text))
            If IsNumeric(Me.lblMaxChoke.Text) AndAlso CSng(Me.lblMaxChoke.Text) > 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Max Choke", CSng(Me.lblMaxChoke.Text))
            ' cmdChoke's caption holds the current choke value, as set by trkChoke_Scroll, so the
            ' button text itself is what gets stored.
            If IsNumeric(Me.cmdChoke.Text) AndAlso CSng(Me.cmdChoke.Text) >= 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Choke", CSng(Me.cmdChoke.Text))
            If IsNumeric(Me.nudBPperTrade.Text) AndAlso CSng(Me.nudBPperTrade.Text) > 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Allocation", CSng(Me.nudBPperTrade.Text))
            Ini.SaveData(INI_SECTION_THROTTLE, "Allow Forming", Me.chkFormingSignal.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Allow New", Me.chkNewSignal.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Allow Reinforcing", Me.chkReinforcingSignal.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Allow In Signal", Me.chkInSignal.Checked)
            If IsNumeric(Me.txtInBars.Text) AndAlso CSng(Me.txtInBars.Text) >= 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Bars In Trade", CSng(Me.txtInBars.Text))
            Ini.SaveData(INI_SECTION_THROTTLE, "Allow Pattern", Me.chkPattern.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Require Signal", Me.chkRequireSignal.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Require Pattern", Me.chkRequirePattern.Checked)
            Ini.SaveData(INI_SECTION_THROTTLE, "Group Confirmation", Me.chkGroupConf.Checked)
            If IsNumeric(Me.txtGroupSignals.Text) AndAlso CSng(Me.txtGroupSignals.Text) >= 0 Then Ini.SaveData(INI_SECTION_THROTTLE, "Group Signals", CSng(Me.txtGroupSignals.Text))
            ' msPriority and the module-level flags and values below are stored as they are, with
            ' no checks.
            Ini.SaveData(INI_SECTION_THROTTLE, "Signal Priority", msPriority)
            Ini.SaveData(INI_SECTION_THROTTLE, "Use Priority", Me.chkUsePriority.Checked)

            Ini.SaveData(INI_SECTION_THROTTLE, "Tradeplan", Me.cmbTradeplan.SelectedItem.ToString)

            Ini.SaveData(INI_SECTION_THROTTLE, "MinShortPriceEnabled", mbMinShortPrice)
            Ini.SaveData(INI_SECTION_THROTTLE, "MinShortPriceValue", mfMinShortPrice)
            Ini.SaveData(INI_SECTION_THROTTLE, "MaxBidAskSpreadEnabled", mbMaxBidAskSpread)
            Ini.SaveData(INI_SECTION_THROTTLE, "MaxBidAskSpreadValue", mfMaxBidAskSpread)
            Ini.SaveData(INI_SECTION_THROTTLE, "MaxBidAskSpreadPercent", mbMaxBidAskPercent)
            Ini.SaveData(INI_SECTION_THROTTLE, "MaxSharesPerTradeEnabled", mbMaxSharesPerTrade)
            Ini.SaveData(INI_SECTION_THROTTLE, "MaxSharesPerTradeValue", mnMaxSharesPerTrade)
            Ini.SaveData(INI_SECTION_THROTTLE, "TradeInIncrementsEnabled", mbTradeInIncrements)
            Ini.SaveData(INI_SECTION_THROTTLE, "TradeInIncrementsValue", mnTradeInIncrements)
            Ini.SaveData(INI_SECTION_THROTTLE, "AllowOddLotsEnabled", mbAllowOddLots)
            Ini.SaveData(INI_SECTION_THROTTLE, "TrailingChoke", mbTrailingChoke)
            Ini.SaveData(INI_SECTION_THROTTLE, "ChokeOnTicks", mbTickChoke)
            Ini.SaveData(INI_SECTION_THROTTLE, "ChokeInPnts", mbChokeInPnts)
            Ini.SaveData(INI_SECTION_THROTTLE, "ShowConfirmation", mbShowConfirmation)

            ' Ini is disposed before the early exit below, so the settings are written and
            ' released whether or not the close event is raised.
            Ini.Dispose()

            'Allow ot close without asking what to do with fake trades
            If Me.mbDontWarnOnClose Then Exit Sub

            'Since these are fake trades we dont want to close tradeplanner
            If e.CloseReason = CloseReason.UserClosing Then
                ' OnExitThrottle is raised only for UserClosing, so closes started by code or by
                ' the system skip it. The current e.Cancel value is passed to the handlers.
                RaiseEvent OnExitThrottle(e.Cancel)
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            ' The When filter runs before the stack unwinds, which is why
            ' DravoNo.modOTError.GetExceptionPointers can still be read here. Exceptions the filter rejects
            ' are not caught and propagate to the caller.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Calls SetTradeUI(True) first and reads mbReadyToSubmit only afterwards, so OnCloseThrottle
    ''' depends on the state SetTradeUI leaves behind. ThrottleEvent's X key calls this with Nothing
    ''' arguments.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Dim sNativeStack As String = String.Empty
        Try
            SetTradeUI(True)

            If Me.mbReadyToSubmit = True Then 'This is release or de-selection of the button
                RaiseEvent OnCloseThrottle()
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' When the throttle is ready, the checkbox and form are repainted at once, so the new tick
    ''' shows before OnCloseThrottle handlers run. Otherwise the change only updates the box.
    ''' </summary>
    Private Sub chkExitAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExitAll.CheckedChanged
        Dim sNativeStack As String = String.Empty
        Try
            If Me.mbReadyToSubmit = True Then
                CType(sender, CheckBox).Refresh()
                Me.Refresh()
                RaiseEvent OnCloseThrottle()
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles trading. The list-mode checks run only on the arming path. After SetTradeUI(False),
    ''' mbReadyToSubmit is read again to choose between raising OnTradeThrottle and reverting the
    ''' per-trade value.
    ''' </summary>
    Private Sub cmdTrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTrade.Click
        Dim sNativeStack As String = String.Empty
        Try
            If ValidateUI() = False Then Exit Sub

            ' At the slider's Maximum the long/short ratio leaves no shorts, so the second-list
            ' checks are skipped. Any lower value needs a visible second list that isn't in Groups
            ' mode.
            Dim NoShorts As Boolean = Me.trkLSRatio.Value = Me.trkLSRatio.Maximum

            If Me.mbReadyToSubmit = False Then
                If goUserInterface.FocusListGroupsOnly = True Then
                    MsgBox(TL("Trade Throttle cannot trade in 'Groups' mode.\nPlease switch to 'Symbols' or 'Both'."), , TL("Main list"))
                    Exit Sub
                End If
                If NoShorts = False Then
                    If goUserInterface.FocusList2Visible = False Then
                        MsgBox(TL("Trade Throttle cannot trade shorts when the second list is not visible.\nPlease view both lists."), , TL("Invalid settings"))
                        Exit Sub
                    End If
                    If goUserInterface.FocusList2GroupsOnly = True Then
                        MsgBox(TL("Trade Throttle cannot trade in 'Groups' mode.\nPlease switch to 'Symbols' or 'Both'."), , TL("Second list"))
                        Exit Sub
                    End If
                End If
            End If

            SetTradeUI(False)

            If Me.mbReadyToSubmit = True Then
                ' CInt on the Decimal value rounds to even, so 2.5 becomes 2 and 3.5 becomes 4.
                ' Only this path saves the spinner into mnBPPerTrade.
                Me.mnBPPerTrade = CInt(Me.nudBPperTrade.Value)
                RaiseEvent OnTradeThrottle()
            Else
                ' On the other path, whatever the spinner holds is discarded and the last stored
                ' value is shown again.
                Me.nudBPperTrade.Value = Me.mnBPPerTrade
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub ctlThrottleOrders_OnChartSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Handles ctlThrottleOrders.OnChartSymbol
        Dim sNativeStack As String = String.Empty
        Try
            ' Forwards the order grid's chart request to the host unchanged.
            RaiseEvent OnChartSymbol(sSymbol, sCountry, sExchange, nSymbolType)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub ctlThrottleOrders_OnSubmitOrders(ByVal colTrades As System.Collections.Generic.SortedList(Of String, DravoNo.TypeThrottleTrade), ByVal bCloseTrades As Boolean) Handles ctlThrottleOrders.OnSubmitOrders
        Dim sNativeStack As String = String.Empty
        Try
            ' Checks the UI here, then runs the same toggle as the Trade button, so the throttle's
            ' state is switched before the batch and its close flag go to the host.
            If ValidateUI() = False Then Exit Sub

            cmdTrade_Click(Nothing, Nothing)

            'Submit orders
            RaiseEvent OnSubmitOrders(colTrades, bCloseTrades)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both ValueChanged and Scroll, so values set in code, such as hotkeys N, Y and H,
    ''' refresh the text as drags do. Total allocation is Max Margin scaled by the slider's
    ''' fraction. For example, a margin of 50 with value 30 of 100 gives 15.
    ''' </summary>
    Private Sub trkTotalAllocation_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkTotalAllocation.ValueChanged, trkTotalAllocation.Scroll
        Dim sNativeStack As String = String.Empty
        Try
            If Me.mbInitializing Then Exit Sub
            If ValidateUI() = False Then Exit Sub

            ' ValidateUI runs first because this CSng throws on non-numeric label text.
            Dim fMAP As Single = CSng(Me.lblMaxMargin.Text)
            Me.txtTotalAllocation.Text = TL(Math.Round(fMAP * trkTotalAllocation.Value / trkTotalAllocation.Maximum, 2).ToString)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub trkChoke_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkChoke.ValueChanged, trkChoke.Scroll
        Dim sNativeStack As String = String.Empty
        Try
            If Me.mbInitializing Then Exit Sub
            If ValidateUI() = False Then Exit Sub

            Dim fChokeMin As Single = CSng(Me.lblMinChoke.Text)
            Dim fChokeMax As Single = CSng(Me.lblMaxChoke.Text)
            ' Maps the slider position linearly onto the Min–Max choke labels, rounded to 2
            ' places. For example, Min 10, Max 60 and slider 40 on 0–100 give 10 + 50 × 0.4 = 30.
            Me.cmdChoke.Text = TL(Math.Round(fChokeMin + (fChokeMax - fChokeMin) * (trkChoke.Value - trkChoke.Minimum) / (trkChoke.Maximum - trkChoke.Minimum), 2).ToString)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Dragging only refreshes the caption through trkChoke_Scroll. The choke reaches the host on
    ''' mouse release, on a caption click, or from hotkeys C, M, U and J, which call this directly.
    ''' </summary>
    Private Sub trkChoke_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkChoke.MouseUp, cmdChoke.Click
        Dim sNativeStack As String = String.Empty
        Try
            RaiseEvent OnChokeThrottle()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub chkAny_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAny.CheckedChanged
        Dim sNativeStack As String = String.Empty
        Try
            ' "Any" turns off the long/short slider. Code can still set its Value, as hotkey B
            ' does after checking the box.
            Me.trkLSRatio.Enabled = Not Me.chkAny.Checked

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub lblMaxMargin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMaxMargin.Click
        Dim sNativeStack As String = String.Empty
        Try
            Dim Setting As New frmThrottleSetting()
            Dim fmargin As Double = goBrokerManager.DefaultBroker.DefaultAccount.TotalPositionsValue
            ' The lower limit is the positions' share of positions plus buying power, in percent,
            ' at least 1, rounded to 2 places. For example, positions of 20,000 and buying power
            ' of 80,000 give 20. The upper limit is 100.
            Dim fCashPercentage As Single = CSng(Math.Round(Math.Max(1, (fmargin * 100) / (goBrokerManager.DefaultBroker.DefaultAccount.CurrentBP + fmargin)), 2))
            Setting.Initialize("Max Margin", CSng(Me.lblMaxMargin.Text), fCashPercentage, 100)
            Setting.ShowDialog()

            If Setting.DialogResult = Windows.Forms.DialogResult.OK Then
                ' The label is updated before SetTotalAllocation and the scroll recalculation
                ' because trkTotalAllocation_Scroll reads the new margin from this label.
                Me.lblMaxMargin.Text = Setting.GetValue.ToString
                Call SetTotalAllocation()
                RaiseEvent OnUpdateTradeThrottlePotential(False)
                RaiseEvent OnUpdateThrottleStatus()
                Call trkTotalAllocation_Scroll(Nothing, Nothing)
            End If
            ' A form shown with ShowDialog isn't disposed when it closes, so it is disposed here
            ' on both the OK and cancel paths.
            Setting.Dispose()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub lblMinChoke_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMinChoke.Click
        Dim sNativeStack As String = String.Empty
        Try
            Dim Setting As New frmThrottleSetting()
            ' The current Max Choke is passed as the ceiling and 0 as the floor, pairing with the
            ' Max Choke dialog so the two limits can't cross.
            Setting.Initialize("Min Choke", CSng(Me.lblMinChoke.Text), 0, CSng(Me.lblMaxChoke.Text))
            Setting.ShowDialog()

            If Setting.DialogResult = Windows.Forms.DialogResult.OK Then
                Me.lblMinChoke.Text = Setting.GetValue.ToString
                ' SetChoke re-applies the new range to the choke controls before the host is told
                ' to refresh status.
                Call SetChoke()
                RaiseEvent OnUpdateThrottleStatus()
            End If
            Setting.Dispose()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub lblMaxChoke_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMaxChoke.Click
        Dim sNativeStack As String = String.Empty
        Try
            Dim Setting As New frmThrottleSetting()
            ' This dialog's floor is the current Min Choke and its ceiling is 100.
            Setting.Initialize("Max Choke", CSng(Me.lblMaxChoke.Text), CSng(Me.lblMinChoke.Text), 100)
            Setting.ShowDialog()

            If Setting.DialogResult = Windows.Forms.DialogResult.OK Then
                Me.lblMaxChoke.Text = Setting.GetValue.ToString
                Call SetChoke()
                RaiseEvent OnUpdateThrottleStatus()
            End If
            Setting.Dispose()

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Lets through only '0'–'9' (codes 48–57) and backspace (8). Signs and decimal points are
    ''' suppressed, so typed values are whole and non-negative, which matches the &gt;= 0 check when
    ''' saving.
    ''' </summary>
    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInBars.KeyPress, txtGroupSignals.KeyPress
        Dim sNativeStack As String = String.Empty
        Try
            If Me.mbInitializing Then Exit Sub

            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                If Asc(e.KeyChar) <> 8 Then 'backspace is allowed.
                    e.Handled = True
                End If
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' e.KeyData includes modifier keys, so Shift+Z or Ctrl+Z doesn't match Keys.Z. Only bare
    ''' letters trigger these actions.
    ''' </summary>
    Private Sub ThrottleEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim sNativeStack As String = String.Empty
        Try
            If Me.mbInitializing Then Exit Sub

            Select Case e.KeyData

                Case Keys.Z
                    ' Z, X and C reuse the button and choke handlers, so they run the same
                    ' validation and raise the same events.
                    Call Me.cmdTrade_Click(Nothing, Nothing)

                Case Keys.X
                    Call Me.cmdClose_Click(Nothing, Nothing)

                Case Keys.C
                    Call Me.trkChoke_MouseUp(Nothing, Nothing)

                Case Keys.B '50/50
                    ' Checking Any fires chkAny_CheckedChanged and disables the slider. The slider
                    ' is then centred and the accumulator reset so later T and G presses start
                    ' from 0.
                    If Me.chkAny.Checked = False Then Me.chkAny.Checked = True
                    Me.trkLSRatio.Value = 0
                    Me.mfLSRatio = 0

                Case Keys.N 'Trade size min
                    ' The ValueChanged handler recomputes the allocation text. The accumulator is
                    ' reset so H and Y step from the minimum.
                    Me.trkTotalAllocation.Value = 0
                    Me.mfTotalAllocPct = 0

                Case Keys.M 'Choke min
                    ' Setting the value fires trkChoke_Scroll. SetChoke then re-applies the range,
                    ' and the choke is sent at once instead of waiting for a mouse release.
                    Me.trkChoke.Value = 0
                    Call Me.SetChoke()
                    Me.mfChokePct = 0
                    Call Me.trkChoke_MouseUp(Nothing, Nothing)

                Case Keys.T 'Short heavy
                    ' mfLSRatio keeps the unrounded position, so fractional steps add up. With
                    ' Maximum 100 each press moves 2. With Maximum 25 each press adds 0.5, and
                    ' CInt's banker's rounding decides when the slider visibly moves. The
                    ' accumulator is clamped to the slider's range too.
                    Me.mfLSRatio = Math.Max(Me.mfLSRatio - CSng(Me.trkLSRatio.Maximum / 50), CSng(Me.trkLSRatio.Minimum))
                    ' The slider is also clamped directly, in case the accumulator came from an
                    ' earlier range. Mouse drags don't update mfLSRatio, so the next key press
                    ' continues from the last keyed position.
                    Me.trkLSRatio.Value = Math.Max(Math.Min(CInt(Me.mfLSRatio), Me.trkLSRatio.Maximum), Me.trkLSRatio.Minimum)

                Case Keys.G 'Long heavy
                    ' The colon makes both statements part of the single-line If. Leaving Any mode
                    ' resets the accumulator only when the box was checked.
                    If Me.chkAny.Checked Then Me.chkAny.Checked = False : Me.mfLSRatio = 0
                    Me.mfLSRatio = Math.Min(Me.mfLSRatio + CSng(Me.trkLSRatio.Maximum / 50), CSng(Me.trkLSRatio.Maximum))
                    Me.trkLSRatio.Value = Math.Max(Math.Min(CInt(Me.mfLSRatio), Me.trkLSRatio.Maximum), Me.trkLSRatio.Minimum)

                Case Keys.Y 'Less trades
                    ' The step is 1/50 of Maximum. With Maximum 100, ten presses from 20 reach 0
                    ' and further presses stay at Minimum. The ValueChanged handler then refreshes
                    ' the allocation text.
                    Me.mfTotalAllocPct = Math.Max(Me.mfTotalAllocPct - CSng(Me.trkTotalAllocation.Maximum / 50), CSng(Me.trkTotalAllocation.Minimum))
                    Me.trkTotalAllocation.Value = Math.Max(Math.Min(CInt(Me.mfTotalAllocPct), Me.trkTotalAllocation.Maximum), Me.trkTotalAllocation.Minimum)

                Case Keys.H 'More trades
                    Me.mfTotalAllocPct = Math.Min(Me.mfTotalAllocPct + CSng(Me.trkTotalAllocation.Maximum / 50), CSng(Me.trkTotalAllocation.Maximum))
                    Me.trkTotalAllocation.Value = Math.Max(Math.Min(CInt(Me.mfTotalAllocPct), Me.trkTotalAllocation.Maximum), Me.trkTotalAllocation.Minimum)

                Case Keys.U 'Less fish
                    ' Each press sends the choke to the host straight away, unlike a slider drag,
                    ' which waits for the mouse release.
                    Me.mfChokePct = Math.Max(Me.mfChokePct - CSng(Me.trkChoke.Maximum / 50), CSng(Me.trkChoke.Minimum))
                    Me.trkChoke.Value = Math.Max(Math.Min(CInt(Me.mfChokePct), Me.trkChoke.Maximum), Me.trkChoke.Minimum)
                    Call Me.trkChoke_MouseUp(Nothing, Nothing)

                Case Keys.J 'More fish
                    ' Steps up by Maximum/50 and is capped at Maximum. As with U, the new choke is
                    ' sent on every press.
                    Me.mfChokePct = Math.Min(Me.mfChokePct + CSng(Me.trkChoke.Maximum / 50), CSng(Me.trkChoke.Maximum))
                    Me.trkChoke.Value = Math.Max(Math.Min(CInt(Me.mfChokePct), Me.trkChoke.Maximum), Me.trkChoke.Minimum)
                    Call Me.trkChoke_MouseUp(Nothing, Nothing)

                ' Other keys, and letters pressed with a modifier, fall through here unchanged.
                Case Else
                    'Do nothing

            End Select

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub


End Class
