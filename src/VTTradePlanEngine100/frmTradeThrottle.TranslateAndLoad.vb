' Sets the trade throttle window's translated captions and tooltips and, on Load, restores its
' saved settings from an INI store into controls and member fields. Load fills the template combo
' before selecting the stored name, writes each setting while mbInitializing is True, then clears
' the flag before units labels, validation and the status events run. If validation passes, Load
' starts a 500 ms timer. The flag is also cleared in Finally, so an exception or early exit never
' leaves it set.
Imports DravoNo
Imports VTUtility100.modUtilityMain

Partial Friend Class frmTradeThrottle
    Inherits DravoNo.frmBase

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Declared WithEvents, so assigning a new Timer in Load hooks any Handles clauses written for
    ''' this field.
    ''' </summary>
    Private WithEvents moTradeThrottleTimer As System.Windows.Forms.Timer
#Region " Form Definition - Properties, Variables, Enums, etc. "

#End Region
#Region " Public Properties, Methods, and Events "

#End Region
#Region " Routines supporting form functionality "

#End Region
#Region " External References (forms, modules, etc. "

    ''' <summary>
    ''' Sizes ctlThrottleOrders from the label lblctlThrottleOrders; Load hides that label once the
    ''' control has been initialized.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()
        'Set the control size.
        ctlThrottleOrders.SetControlSize(lblctlThrottleOrders)

    End Sub
#End Region

#Region " Proprietary Code "

    ''' <summary>
    ''' Captions go through TL, but every tooltip below is passed as a literal string without TL.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Text = TL("Trade Throttle")
        lblTotalAllocation.Text = TL("BP:")
        lblChoke.Text = TL("Choke:")
        lblPerTradeAllocation.Text = TL("BP % / Trade:")
        chkAny.Text = TL("Any")
        lblLSRatio.Text = TL("L:S")
        lbl10.Text = TL("1:0")
        lbl31.Text = TL("3:1")
        lbl21.Text = TL("2:1")
        lbl11.Text = TL("1:1")
        lbl12.Text = TL("1:2")
        lbl13.Text = TL("1:3")
        lbl01.Text = TL("0:1")
        lblNew.Text = TL("New")
        lblForming.Text = TL("Forming")
        lblReinforcing.Text = TL("Reinforcing")
        lblInSignal.Text = TL("In <=")
        lblPatterns.Text = TL("Chart Pattern")
        lblNew.Text = TL("New")
        cmdTrade.Text = TL("&ENTER Trades")
        cmdClose.Text = TL("E&XIT Trades")
        ' The hex string is parsed in base 16 into an Integer code point, turned into a
        ' one-character string, and only then handed to TL.
        cmdUp.Text = TL(Char.ConvertFromUtf32(Convert.ToInt32("2191", 16)))
        cmdDown.Text = TL(Char.ConvertFromUtf32(Convert.ToInt32("2193", 16)))

        ttMain.SetToolTip(cmdTrade, "Enter Trades")
        ttMain.SetToolTip(cmdClose, "Cancel Open Orders and Exit Trades")
        ttMain.SetToolTip(chkExitAll, "Exit all Open Position in the Account")
        ttMain.SetToolTip(chkAny, "Trade any Long and Short Signals regardless of their Ratio")
        ttMain.SetToolTip(lblLSRatio, "Long/Short Ratio for Trading")
        ttMain.SetToolTip(trkLSRatio, "Set the Long/Short Ratio for Trading")
        ttMain.SetToolTip(lblLSStatus, "Open Long and Short Positions")
        ttMain.SetToolTip(trkTotalAllocation, "Set the Maximum Total Allocation (% of Buying Power)")
        ttMain.SetToolTip(lblTotalAllocation, "Maximum Total Allocation (% of Buying Power)")
        ttMain.SetToolTip(lblChokeType, "Choke stop type: Fixed Loss or Simple Trailing Profit")
        ttMain.SetToolTip(trkChoke, "Set the Choke Level")
        ttMain.SetToolTip(lblChoke, "Current Choke Level")
        ttMain.SetToolTip(cmdChoke, "Apply Choke Level")
        ttMain.SetToolTip(nudBPperTrade, "Set the Allocation per Trade (% of Buying Power)")
        ' Multi-line tooltips are built by joining the lines with vbCrLf.
        ttMain.SetToolTip(ctlMargin, "BP Meter:" & vbCrLf & "Orders (yellow)" & vbCrLf & "Positions (blue)" & vbCrLf & "Non-Throttle Positions (grey)" & vbCrLf & "Expected Margin (black mark)")
        ttMain.SetToolTip(ctlChoke, "Choke Meter:" & vbCrLf & "Trades moving away from Choke Stop (green)" & vbCrLf & "Trades moving toward Choke Stop (red)" & vbCrLf & "Average Distance from Choke Stop (black mark)")
        ttMain.SetToolTip(ctlDirection, "Trade Meter:" & vbCrLf & "Long Exposure (green)" & vbCrLf & "Short Exposure (red)")
        ttMain.SetToolTip(lblMaxMargin, "Click to change the Maximum Total Allocation (% of Buying Power) displayed")
        ttMain.SetToolTip(lblMinChoke, "Click to change the Minimum Choke displayed")
        ttMain.SetToolTip(lblMaxChoke, "Click to change the Maximum Choke displayed")
        ttMain.SetToolTip(lblSettings, "Click to change the Settings for Equity Trades")
        ttMain.SetToolTip(cmdUseAvailableBP, "Set the Allocation per Trade to use all specified Buying Power.")
        ttMain.SetToolTip(cmdUp, "Increase Priority of selected Signal")
        ttMain.SetToolTip(cmdDown, "Decrease Priority of selected Signal")

        ttMain.SetToolTip(chkNewSignal, "Allow Trading New Signals (Available/All)")
        ttMain.SetToolTip(lblNew, "Allow Trading New Signals (Available/All)")
        ttMain.SetToolTip(chkFormingSignal, "Allow Trading Forming Signals (Available/All)")
        ttMain.SetToolTip(lblForming, "Allow Trading Forming Signals (Available/All)")
        ttMain.SetToolTip(chkReinforcingSignal, "Allow Trading Reinforcing Signals (Available/All)")
        ttMain.SetToolTip(lblReinforcing, "Allow Trading Reinforcing Signals (Available/All)")
        ttMain.SetToolTip(chkInSignal, "Allow Trading Signals fired within the Number of Bars specified (Available/All)")
        ttMain.SetToolTip(lblInSignal, "Allow Trading Signals fired within the Number of Bars specified (Available/All)")
        ttMain.SetToolTip(lblBars, "Allow Trading Signals fired within the Number of Bars specified (Available/All)")
        ttMain.SetToolTip(chkPattern, "Allow Trading Chart Patterns (Available/All)")
        ttMain.SetToolTip(lblPatterns, "Allow Trading Chart Patterns (Available/All)")
        ttMain.SetToolTip(chkUsePriority, "Trade based on specified Priority")


        ttMain.SetToolTip(chkRequireSignal, "Require a Trading Signal")
        ttMain.SetToolTip(chkRequirePattern, "Require a Chart Pattern")
        ttMain.SetToolTip(chkGroupConf, "Require Group Confirmation from the Number of Symbols specified using any combination of the enabled signal types")
        ttMain.SetToolTip(sbStatus, "Available Long and Short Trades.  " & vbCrLf & "Current Trade Throttle Buying Power (%).")

    End Sub

    ''' <summary>
    ''' The INI object is created once, shared with ctlThrottleOrders, read for every setting and
    ''' then disposed. lsSymbol stays empty unless the exception filter fills it.
    ''' </summary>
    Private Sub frmTradeThrottle_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim lsSymbol As String = String.Empty
        Dim loIni As VTUtility100.CIni = Nothing

        Try

            ' Stays True while saved values are written into the controls. It is cleared
            ' after every setting is loaded and before validation and the status events run,
            ' or when loading ends early.
            mbInitializing = True

            'Make sure that this object is unloaded when the g parent is, by making them "related"
            Owner = CType(Control.FromHandle(New IntPtr(goMainWindow.Handle)), Form)
            'Load symbols and update the UI.

            loIni = New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath(), EvveRen.CDBUtils.INITableName)

            ' The order grid gets the same INI object, the default broker, that broker's default
            ' account name and moDataManager, plus two False flags.
            ctlThrottleOrders.Initialize(loIni, goBrokerManager.DefaultBroker.Broker, _
                                      goBrokerManager.DefaultBroker.DefaultAccount.AccountName, moDataManager, _
                                      False, False)
            lblctlThrottleOrders.Visible = False


            ' Cleared first so the template list never holds duplicates when Load runs again.
            cmbTradeplan.Items.Clear()
            Dim tradeplans() As String
            tradeplans = goBrokerManager.TradePlanManager.TemplateNames.ToArray
            For i As Integer = 0 To tradeplans.Length - 1
                ' Authorized internal users see every template. Other users see only templates
                ' whose Target is not Instrument, so an Instrument template is left out for them.
                If goSecurity.AuthorizedNirvanaInternal() OrElse _
                    goBrokerManager.TradePlanManager.TradePlanTemplate(tradeplans(i)).Target <> ITradePlanTemplate.enuTemplateTarget.Instrument Then
                    cmbTradeplan.Items.Add(tradeplans(i))
                End If
            Next

            ' The two entries are added after the templates, and only if a template did not
            ' already supply that exact name, so each appears once.
            If Not cmbTradeplan.Items.Contains("(Strategy)") Then cmbTradeplan.Items.Add("(Strategy)")
            If Not cmbTradeplan.Items.Contains("(None)") Then cmbTradeplan.Items.Add("(None)")

            ' Falls back to "(Strategy)" when no name is stored; the entries above make sure both
            ' fallbacks are present in the list.
            cmbTradeplan.SelectedItem = loIni.LoadData(INI_SECTION_THROTTLE, "Tradeplan", "(Strategy)")

            chkExitAll.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Exit All", False)
            chkAny.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Any", False)
            ' A stored value outside the TrackBar's Minimum..Maximum makes the Value setter throw,
            ' which ends loading here; Finally still disposes loIni and clears the flag.
            trkLSRatio.Value = loIni.LoadData(INI_SECTION_THROTTLE, "Long Short Ratio", 3)

            ' Rounded to two places before display, e.g. a stored 33.3333 shows as 33.33.
            lblMaxMargin.Text = CStr(System.Math.Round(loIni.LoadData(INI_SECTION_THROTTLE, "Max Margin", 100.0), 2))
            txtTotalAllocation.Text = CStr(System.Math.Round(loIni.LoadData(INI_SECTION_THROTTLE, "Total Allocation", 50.0), 2))
            ' Runs after both the max-margin and total-allocation texts are filled and while
            ' mbInitializing is still True.
            SetTotalAllocation()

            lblMinChoke.Text = CStr(System.Math.Round(loIni.LoadData(INI_SECTION_THROTTLE, "Min Choke", 0.1), 2))
            lblMaxChoke.Text = CStr(System.Math.Round(loIni.LoadData(INI_SECTION_THROTTLE, "Max Choke", 3.0), 2))
            cmdChoke.Text = CStr(System.Math.Round(loIni.LoadData(INI_SECTION_THROTTLE, "Choke", 3.0), 2))
            ' Runs after the min, max and current choke texts are filled.
            SetChoke()

            nudBPperTrade.Text = CStr(System.Math.Round(loIni.LoadData(INI_SECTION_THROTTLE, "Allocation", 5.0), 2))

            chkFormingSignal.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Allow Forming", True)
            chkNewSignal.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Allow New", True)
            chkReinforcingSignal.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Allow Reinforcing", False)
            chkInSignal.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Allow In Signal", False)
            ' The Integer default is turned into text by implicit conversion, so 2 shows as "2";
            ' txtGroupSignals below works the same way.
            txtInBars.Text = loIni.LoadData(INI_SECTION_THROTTLE, "Bars In Trade", 2)
            chkPattern.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Allow Pattern", False)
            chkRequireSignal.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Require Signal", False)
            chkRequirePattern.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Require Pattern", False)
            chkGroupConf.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Group Confirmation", False)
            txtGroupSignals.Text = loIni.LoadData(INI_SECTION_THROTTLE, "Group Signals", 2)

            ' Holds the priority order that OrderSignalPriority applies after loading.
            msPriority = loIni.LoadData(INI_SECTION_THROTTLE, "Signal Priority", "NFRIC")
            chkUsePriority.Checked = loIni.LoadData(INI_SECTION_THROTTLE, "Use Priority", False)

            mbMinShortPrice = loIni.LoadData(INI_SECTION_THROTTLE, "MinShortPriceEnabled", True)
            ' The loaded value is narrowed to Single to fit the field.
            mfMinShortPrice = CType(loIni.LoadData(INI_SECTION_THROTTLE, "MinShortPriceValue", 5.0), Single)

            mbMaxBidAskSpread = loIni.LoadData(INI_SECTION_THROTTLE, "MaxBidAskSpreadEnabled", True)
            mfMaxBidAskSpread = CType(loIni.LoadData(INI_SECTION_THROTTLE, "MaxBidAskSpreadValue", 0.05), Single)
            mbMaxBidAskPercent = loIni.LoadData(INI_SECTION_THROTTLE, "MaxBidAskSpreadPercent", False)

            mbMaxSharesPerTrade = loIni.LoadData(INI_SECTION_THROTTLE, "MaxSharesPerTradeEnabled", False)
            mnMaxSharesPerTrade = loIni.LoadData(INI_SECTION_THROTTLE, "MaxSharesPerTradeValue", 100)

            mbTradeInIncrements = loIni.LoadData(INI_SECTION_THROTTLE, "TradeInIncrementsEnabled", False)
            mnTradeInIncrements = loIni.LoadData(INI_SECTION_THROTTLE, "TradeInIncrementsValue", 100)

            mbAllowOddLots = loIni.LoadData(INI_SECTION_THROTTLE, "AllowOddLotsEnabled", False)

            mbTrailingChoke = loIni.LoadData(INI_SECTION_THROTTLE, "TrailingChoke", False)
            mbTickChoke = loIni.LoadData(INI_SECTION_THROTTLE, "ChokeOnTicks", True)
            mbChokeInPnts = loIni.LoadData(INI_SECTION_THROTTLE, "ChokeInPnts", False)

            mbShowConfirmation = loIni.LoadData(INI_SECTION_THROTTLE, "ShowConfirmation", True)
            ' Disposed and set to Nothing here so the Finally block does not dispose it a second
            ' time.
            loIni.Dispose()
            loIni = Nothing

            mbInitializing = False

            ' Each units label shows "pts" when the choke is measured in points and "%" otherwise.
            lblChokeType.Text = TL(IIf(mbChokeInPnts, "pts", "%"))
            lblPercent4.Text = TL(IIf(mbChokeInPnts, "pts", "%"))
            lblPercent5.Text = TL(IIf(mbChokeInPnts, "pts", "%"))

            ' Gives lblChokeType the stop-type code: "TP" for a trailing choke, "FL" otherwise,
            ' matching the Fixed Loss / Trailing Profit tooltip.
            lblChokeType.Text = TL(IIf(mbTrailingChoke, "TP", "FL"))

            ' On failed validation, neither status event is raised and no timer is created; the
            ' Finally block still runs.
            If Not ValidateUI() Then Exit Sub

            ' Raised only after mbInitializing is False, so handlers see a fully loaded form.
            RaiseEvent OnUpdateTradeThrottlePotential(False)
            RaiseEvent OnUpdateThrottleStatus()
            OrderSignalPriority()

            ' A new Timer is created on each Load, and it starts ticking every 500 ms as soon as
            ' Enabled is set.
            moTradeThrottleTimer = New Timer()
            moTradeThrottleTimer.Interval = 500
            moTradeThrottleTimer.Enabled = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, lsSymbol)
            ' The log entry holds the managed stack trace, then a labelled block with whatever
            ' native detail was placed in lsSymbol.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + lsSymbol, True)
        Finally
            ' Covers an exception thrown before the normal dispose; after that dispose loIni is
            ' Nothing, so this line does nothing.
            If loIni IsNot Nothing Then loIni.Dispose()
            ' Clears the flag however the Try block ends.
            mbInitializing = False
        End Try
    End Sub

#End Region


End Class
