' Handles user actions on the option finder control and keeps the position lists, profit curves,
' option chain and chart in step. mcolGridPositions holds the positions picked in the chain, keyed
' by symbol. mcolAllPositions is the open-position list that feeds the profit curves. Several
' handlers share one sequence: pick margining from the global mode, get a confirmed daily series,
' choose a date record, call COptionFinder.BuildResult, and pass the levels on. The underlier
' buttons edit mcolGridPositions and then call the chain-selection handler again. The positions
' grid keeps the shown result in tdbPositions.Tag, which the plans grid later reads to keep a
' matching row selected.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports EvveRen
Imports EvveRen.CDBUtils
Imports VTUtility100.modUtilityMain
Imports VTUtility100.modDBUtils

Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase

#Region " Member Variables "

#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Opens a non-modal profit curve window from the same inputs the embedded profit curve control
    ''' gets in ctlOptionChain_SelectedContract. It does not change mcolAllPositions, so the window
    ''' shows the positions merged on the last chain selection.
    ''' </summary>
    Private Sub ctlProfitCurves_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ctlProfitCurves.MouseDoubleClick
        Const ksMETHOD As String = "ctlProfitCurves_MouseDoubleClick"
        Dim sNativeErrInfo As String = String.Empty
        Dim pointfx() As PointF
        Dim bMargined As Boolean
        Dim dpDate As COTDPBase
        Dim nDateRec As Integer
        Dim nPositionCount As Integer
        Dim oPlan As ITradePlan
        Dim oResult As COptionFinderResult

        Try

            Dim dlg As New frmProfitCurves()

            ' Margin is applied in every mode except ProfitCurve.
            bMargined = goGlobals.Mode <> enuMode.ProfitCurve
            ' nPositionCount stays 0 when no grid positions have been picked yet.
            If mcolGridPositions IsNot Nothing Then nPositionCount = Me.mcolGridPositions.Count
            Me.DisplayPrices(moDP, nPositionCount)

            oPlan = Me.moTradePlanManager.ActiveTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, Me.moDP.Symbol, Me.moDP.Country, Me.moDP.Exchange, Me.moDP.SymbolType)

            ' The graph is created only when first needed, with the current target type, so that
            ' its target area can be read. If it is still Nothing after that, pointfx stays
            ' Nothing and is passed as Nothing to BuildResult.
            If Me.moGraph Is Nothing Then InitGraph(Me.moGraph, moSettings.TargetType)

            If Me.moGraph IsNot Nothing Then pointfx = Me.moGraph.GetProperties(IOTGraph.enuGraphUtilityType.TargetArea)
            dpDate = Me.moDP.GetDP(enuDPConfirmation.Confirmed, enuPeriodicity.AllDaily, 1)
            ' BackTest and RealTime use the record matching the simulated current time. Other
            ' modes use the newest record, e.g. NumRec 250 gives record 249.
            If goGlobals.Mode = enuMode.BackTest Or goGlobals.Mode = enuMode.RealTime Then
                nDateRec = dpDate.FindRecordByDate(goGlobals.OT_Now)
            Else
                nDateRec = dpDate.NumRec - 1
            End If

            oResult = COptionFinder.BuildResult(moTradePlanManager.TradePlanTemplate("Custom"), dpDate, Me.moDP, Me.moSettings, pointfx, Me.mcolAllPositions, bMargined)

            ' Math.Min caps the loss level at zero: a LossLevel of -200 passes through, while 150
            ' becomes 0.
            dlg.Initialize(dpDate, nDateRec, Me.mcolAllPositions, 0, mfIVMultiplier, Math.Min(0, oResult.LossLevel), oResult.ProfitLevel, oResult.MultiplierDate)
            dlg.Show(Me)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            ' The When filter runs FilterNativeException before the stack unwinds, and that call
            ' fills sNativeErrInfo for the log. Exceptions it rejects are not caught here.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Raised by the option chain, and also called directly by cmdUnderlier_Click after it edits
    ''' mcolGridPositions. It replaces the grid positions and drops closed ones from
    ''' mcolAllPositions. It then merges in the grid positions and rebuilds the embedded profit
    ''' curves.
    ''' </summary>
    Private Sub ctlOptionChain_SelectedContract(ByVal colPositions As System.Collections.Generic.SortedList(Of String, CPositionInfo)) Handles ctlOptionChain.SelectedContract
        Const ksMETHOD As String = "ctlOptionChain_SelectedContract"
        Dim sNativeErrInfo As String = String.Empty
        Dim bMargined As Boolean
        Dim position As CPositionInfo
        Dim pointfx() As PointF
        Dim dpDate As COTDPBase
        Dim nDateRec As Integer
        Dim nPositionCount As Integer
        Dim oPlan As ITradePlan
        Dim oResult As COptionFinderResult

        Try
            bMargined = goGlobals.Mode <> enuMode.ProfitCurve
            Me.mcolGridPositions = colPositions
            If mcolGridPositions IsNot Nothing Then nPositionCount = Me.mcolGridPositions.Count
            If Me.mcolAllPositions Is Nothing Then
                Me.mcolAllPositions = New List(Of CPositionInfo)
            Else
                'First iterate thru positions and remove any that are closed.
                Dim i As Integer = 0
                ' i moves forward only when an item is kept, because RemoveAt shifts the next item
                ' into slot i. For example, [open, closed, closed, open] tests slot 1 three times
                ' before reaching the last open item.
                While i < Me.mcolAllPositions.Count
                    If mcolAllPositions(i).Open = True Then
                        i = i + 1
                    Else
                        mcolAllPositions.RemoveAt(i)
                    End If
                End While

            End If

            If Me.mcolGridPositions IsNot Nothing Then
                For Each position In Me.mcolGridPositions.Values
                    ' Contains checks the list before each Add, so a position object already
                    ' present from an earlier selection is not added a second time.
                    If Me.mcolAllPositions.Contains(position) = False Then Me.mcolAllPositions.Add(position)
                Next
            End If



            ' The count is taken from the new grid positions before the merge, so it excludes open
            ' positions carried over from earlier selections.
            Me.DisplayPrices(moDP, nPositionCount)

            oPlan = Me.moTradePlanManager.ActiveTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, Me.moDP.Symbol, Me.moDP.Country, Me.moDP.Exchange, Me.moDP.SymbolType)

            If Me.moGraph Is Nothing Then InitGraph(Me.moGraph, moSettings.TargetType)

            If Me.moGraph IsNot Nothing Then pointfx = Me.moGraph.GetProperties(IOTGraph.enuGraphUtilityType.TargetArea)
            dpDate = Me.moDP.GetDP(enuDPConfirmation.Confirmed, enuPeriodicity.AllDaily, 1)
            If goGlobals.Mode = enuMode.BackTest Or goGlobals.Mode = enuMode.RealTime Then
                nDateRec = dpDate.FindRecordByDate(goGlobals.OT_Now)
            Else
                nDateRec = dpDate.NumRec - 1
            End If

            oResult = COptionFinder.BuildResult(moTradePlanManager.TradePlanTemplate("Custom"), dpDate, Me.moDP, Me.moSettings, pointfx, Me.mcolAllPositions, bMargined)
            Me.ctlProfitCurves.Initialize(dpDate, nDateRec, Me.mcolAllPositions, False, 0, mfIVMultiplier, Math.Min(0, oResult.LossLevel), oResult.ProfitLevel, False, oResult.MultiplierDate)

            'Redraw the target point.
            If Me.Visible = True Then
                With Me.moDP
                    Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shared by the six option buttons. The direction buttons only store the direction. The point,
    ''' range and double buttons also store the target type and set bRunFinder, so only a target
    ''' change can start an automatic run.
    ''' </summary>
    Private Sub optTarget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPoint.Click, optDouble.Click, optRange.Click, optBullish.Click, optBearish.Click, optNeutral.Click
        Const ksMETHOD As String = "optTarget_Click"
        Dim sNativeErrInfo As String = String.Empty
        Dim bRunFinder As Boolean

        Try


            ' Select Case True runs the first branch whose test is true, so the branch is picked
            ' by which button raised the event.
            Select Case True

                Case sender Is optBullish
                    Me.moSettings.OptionFinderDirection = IOptionFinderSettings.enuOptionFinderDirection.Bullish
                Case sender Is optBearish
                    Me.moSettings.OptionFinderDirection = IOptionFinderSettings.enuOptionFinderDirection.Bearish
                Case sender Is optNeutral
                    Me.moSettings.OptionFinderDirection = IOptionFinderSettings.enuOptionFinderDirection.Neutral
                Case sender Is optPoint
                    Me.moSettings.TargetType = IOptionFinderSettings.enuOptionTargetType.Point
                    bRunFinder = True
                Case sender Is optRange
                    Me.moSettings.TargetType = IOptionFinderSettings.enuOptionTargetType.Range
                    bRunFinder = True
                Case sender Is optDouble
                    Me.moSettings.TargetType = IOptionFinderSettings.enuOptionTargetType.Double
                    bRunFinder = True
            End Select


            'Update the selected target on the chart.
            UpdateTargetGraph()

            ' Update the loss level depicted on the profit curve graph in the Profit Curve UserControl
            ' based on the new target type.
            Me.UpdateLossLevel(True)
            'Redraw the target point.

            With Me.moDP
                Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With
            ' Settings are written to the brokerage INI table only when something changed, and
            ' EnableFinderUI(False) follows only in that case.
            If moSettings.Dirty = True Then
                moSettings.Save(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                EnableFinderUI(False)
            End If

            ' Both the auto-run box and a target-type change are required. A direction change
            ' alone never reruns the finder here.
            If Me.chkAutoRun.Checked = True Then
                If bRunFinder Then Call RunFinder(True, Me.mnDirection)
            End If

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Switches to the expiration target, which uses no chart graph. Any existing graph is removed
    ''' from the chart, and moGraph is cleared so the other handlers recreate it through InitGraph
    ''' when they need a target area.
    ''' </summary>
    Private Sub optExpiration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optExpiration.Click
        Const ksMETHOD As String = "optExpiration_Click"
        Dim sNativeErrInfo As String = String.Empty

        Try

            ' if this event handler is executed during the initialization of the control and form,
            ' don't do anything, otherwise it could cause a problem.
            If Me.mbInit = True Then Exit Sub

            Me.moSettings.TargetType = IOptionFinderSettings.enuOptionTargetType.Expiration

            If Me.moGraph IsNot Nothing Then
                Me.moOTUtility.DeleteGraph(Me.moDP.Symbol, Me.moDP.Country, Me.moDP.Exchange, Me.moDP.SymbolType, Me.moDP.Periodicity, Me.moDP.Compression, Me.moGraph)
            End If
            Me.moGraph = Nothing

            ' Update the loss level depicted on the profit curve graph in the Profit Curve UserControl 
            ' based on the new target type.
            Me.UpdateLossLevel(True)
            'Redraw the target point.
            With Me.moDP
                Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
            End With
            If moSettings.Dirty = True Then
                moSettings.Save(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                EnableFinderUI(False)
            End If


            ' Unlike optTarget_Click, an expiration click reruns the finder whenever auto-run is
            ' checked.
            If Me.chkAutoRun.Checked = True Then Call RunFinder(True, Me.mnDirection)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the allocation dialog modally to edit trade-size parameters. The inner Finally
    ''' disposes both INI objects on every exit, including the early Exit Sub when no data is
    ''' loaded.
    ''' </summary>
    Private Sub cmdMarginCalculator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMarginCalculator.Click
        Const ksMETHOD As String = "cmdMarginCalculator_Click"
        Dim sNativeErrInfo As String = String.Empty

        Try

            Dim dlg As frmAllocation
            Dim ret As System.Windows.Forms.DialogResult
            Dim iniDb As New VTUtility100.CIni(BrokerageDBPath, INITableName)
            Dim ProfileIni As New VTUtility100.CIni(ProfileDBPath(moOTUtility.ProfileName), INITableName)
            Try

            If moDP Is Nothing OrElse moDP.NumRec = 0 Then Exit Sub

            Me.moTradeSize.UpdateAccount(goBrokerManager.DefaultBroker.DefaultAccount.AccountName)
            ' Parameters are loaded from the profile INI before the dialog opens and loaded again
            ' after Terminate. This way mtTradeSizeParams is refreshed from storage whether or not
            ' OK was pressed.
            Me.mtTradeSizeParams = Me.moTradeSize.LoadParameters(ProfileIni, "OptionAllocationControl", Me.moDP)

            dlg = New frmAllocation
            dlg.Initialize(Me.moDP, Nothing, Me.moTradeSize, Me.mtTradeSizeParams, 0, iniDb, True)
            ret = dlg.ShowDialog(Me.Parent)

            ' Only an OK result calls EnableFinderUI(False).
            If ret = Windows.Forms.DialogResult.OK Then
                Call EnableFinderUI(False)
            End If

            dlg.Terminate(iniDb, ProfileIni)
            dlg = Nothing

            Me.mtTradeSizeParams = Me.moTradeSize.LoadParameters(ProfileIni, "OptionAllocationControl", Me.moDP)

            Finally
            iniDb.Dispose()
            ProfileIni.Dispose()
            End Try

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' The buy, sell and reset buttons change the single underlier position, which is stored in
    ''' mcolGridPositions under the data symbol.
    ''' </summary>
    Private Sub cmdUnderlier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdResetUnderlier.Click, cmdBuyUnderlier.Click, cmdSellUnderlier.Click
        Const ksMETHOD As String = "cmdUnderlier_Click"
        Dim sNativeErrInfo As String = String.Empty

        Try


            ' OrElse means CInt runs only on numeric text. "abc", "0" and "-5" all show the
            ' message and stop.
            If IsNumeric(txtUnderlierQuantity.Text) = False OrElse CInt(txtUnderlierQuantity.Text) <= 0 Then
                MsgBox(TL("The Underlier Quantity must be a positive numeric value."), MsgBoxStyle.Information, TL("Option Finder Setup Validation"))
                Exit Sub
            End If

            Dim nQuantity As Integer = CInt(txtUnderlierQuantity.Text)
            ' Selling negates the entered amount: 100 becomes -100.
            If sender Is cmdSellUnderlier Then nQuantity = nQuantity * -1


            If Me.mcolGridPositions Is Nothing Then mcolGridPositions = New SortedList(Of String, CPositionInfo)

            If Me.mcolGridPositions.ContainsKey(Me.moDP.Symbol) = True Then
                'If the position already exists, modify quantity
                Dim position As CPositionInfo = Me.mcolGridPositions(Me.moDP.Symbol)
                ' An existing position is adjusted in place. For example, a holding of 100
                ' followed by selling 100 leaves 0, and the position is removed. Reset removes the
                ' position whatever its quantity.
                position.Quantity = position.Quantity + nQuantity

                If sender Is cmdResetUnderlier OrElse Me.mcolGridPositions(Me.moDP.Symbol).Quantity = 0 Then
                    Me.mcolGridPositions.Remove(Me.moDP.Symbol)
                End If


            ElseIf sender IsNot cmdResetUnderlier Then
                'Create a new position
                Dim dp As CNSDPBase
                ' The position is built on a daily series: moDP itself when it is already daily,
                ' otherwise a daily series fetched for the same symbol.
                If moDP.Periodicity = enuPeriodicity.AllDaily Then
                    dp = Me.moDP
                Else
                    dp = moDP.GetDPEx(moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType, enuPeriodicity.AllDaily, 1)
                End If

                Dim position As New CPositionInfo(dp, False)
                position.Symbol = dp.Symbol
                position.SymbolType = dp.SymbolType
                position.Quantity = nQuantity
                ' The entry price and the stock price at entry are both the close of the last
                ' record given by GetLastRec.
                position.EntryPrice = Me.moDP.Close(CTradePlanUtils.GetLastRec(Me.moDP))
                position.StockPriceAtEntry = Me.moDP.Close(CTradePlanUtils.GetLastRec(Me.moDP))

                Me.mcolGridPositions.Add(Me.moDP.Symbol, position)
            End If

            ' Runs the chain-selection handler again so that the merged position list, the profit
            ' curves and the chart reflect the edited underlier.
            ctlOptionChain_SelectedContract(Me.mcolGridPositions)

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub


    ''' <summary>
    ''' When a plan row is selected, the positions view is filtered to that row's template, and a
    ''' positions row is chosen. The same row is kept when the new result has the same structure;
    ''' otherwise the first row is used. If the template has no positions, the profit curves and
    ''' option chain are reset.
    ''' </summary>
    Private Sub moGridPlans_SelectionChanged() Handles moGridPlans.SelectionChanged
        Const ksMETHOD As String = "moGridPlans_SelectionChanged"
        Dim sNativeErrInfo As String = String.Empty
        Dim nSel As Integer
        Dim sTemplate As String
        Dim bSearching As Boolean
        Dim lastSelRow As Integer

        Try

            If Me.tdbPlans.SelectedRows.Count <= 0 Then Exit Sub

            nSel = Me.tdbPlans.SelectedRows(0)
            If nSel < 0 OrElse nSel >= Me.mdvPlans.Count Then Exit Sub

            Dim lastPositions As List(Of CPositionInfo)
            Dim i As Integer
            Dim newResult As COptionFinderResult
            Dim newPosition As CPositionInfo

            sTemplate = CStr(Me.mdvPlans(nSel)("Template"))
            ' The template name goes through SQLFixup before it is placed inside the quoted
            ' RowFilter expression.
            Me.mdvPositions.RowFilter = "[Template] = '" & VTLoadSave100.modGeneral.SQLFixup(sTemplate) & "'"
            If Me.mdvPositions.Count > 0 Then
                Me.UpdatePositionGridRowSize()

                ' Keeping the previous row is tried only when auto-select is off, the plan grid's
                ' bookmark equals the selected row, and a positions row is selected. Tag must also
                ' hold the list stored by moGridPositions_SelectionChanged.
                If Not Me.chkAutoSelect.Checked AndAlso Me.tdbPlans.Bookmark = nSel _
                        AndAlso Me.tdbPositions.SelectedRows.Count > 0 _
                        AndAlso Me.tdbPositions.Tag IsNot Nothing Then

                    'Ensure whether all position for the selected row match same structure
                    lastPositions = Me.tdbPositions.Tag
                    lastSelRow = Me.tdbPositions.SelectedRows(0)

                    newResult = GetSelectedResult()
                    ' Positions are compared pairwise by index. Types must match; options compare
                    ' Contract.Symbol and other types compare Symbol, both ignoring case.
                    ' Different counts, or two empty lists, leave bSearching False, so row 0 is
                    ' selected.
                    If newResult IsNot Nothing AndAlso lastPositions.Count = newResult.Positions.Count Then

                        For i = 0 To newResult.Positions.Count - 1
                            newPosition = newResult.Positions(i)

                            bSearching = newPosition.SymbolType = lastPositions(i).SymbolType
                            If bSearching Then
                                If newPosition.SymbolType = enuSymbolType.Option Then
                                    'If its option then the option root and maturity date must match
                                    bSearching = StrComp(newPosition.Contract.Symbol, lastPositions(i).Contract.Symbol, CompareMethod.Text) = 0
                                Else
                                    'If its equity, then the symbol must match 
                                    bSearching = StrComp(newPosition.Symbol, lastPositions(i).Symbol, CompareMethod.Text) = 0
                                End If
                            End If

                            ' The loop stops at the first mismatch, which leaves bSearching False.
                            If bSearching = False Then Exit For
                        Next
                    End If
                End If

                Me.tdbPositions.SelectedRows.Clear()

                ' bSearching is True here only when every pair matched.
                If bSearching Then
                    'If all positions matched, then select relevenat positions on the new selected row 
                    Me.moGridPositions.SelectRow(lastSelRow)
                Else
                    'Otherwise default to first row
                    Me.moGridPositions.SelectRow(0)
                End If
                Me.KeepSelectedRowsInView()

            ElseIf Me.Visible = True Then
                ' If we don't have positions, just reset the profit curve control
                Me.moGridPositions.SelectRow(0)

                ' and the prices grid, when options picked underlier price will change 
                'just clear the lines 
                Me.mdtPrices.Rows.Clear()
                Me.ctlProfitCurves.Initialize(Nothing, 0, Nothing, False, 0, 0, 0, 0, False, Nothing)
                Me.ctlOptionChain.Initialize(moDP, Me.moDP.NumRec - 1, Nothing, Me.mcolAllPositions)
                mcolAllPositions = Nothing
                mnNewPositions = 0

                'Redraw the target point.

                With Me.moDP
                    Me.moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                End With


            End If


        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the selected result's positions in the option chain, using the same date-record rule
    ''' as the other handlers. It also stores the result's position list in tdbPositions.Tag for the
    ''' structure match in moGridPositions_SelectionChanged.
    ''' </summary>
    Private Sub moGridPositions_SelectionChanged() Handles moGridPositions.SelectionChanged
        Const ksMETHOD As String = "moGridPositions_SelectionChanged"
        Dim sNativeErrInfo As String = String.Empty

        Try

            Dim result As COptionFinderResult = GetSelectedResult()
            ' There is nothing to show when no result is selected, and Tag is left unchanged.
            If result Is Nothing Then Exit Sub

            ' The upper bound is Count-1, so the array holds exactly Count items. A count of zero
            ' gives an empty array.
            Dim positions As CPositionInfo() = New CPositionInfo(result.Positions.Count - 1) {}
            result.Positions.CopyTo(positions)

            Dim dpDate As COTDPBase = Me.moDP.GetDP(enuDPConfirmation.Confirmed, enuPeriodicity.AllDaily, 1)
            Dim nDateRec As Integer
            If goGlobals.Mode = enuMode.BackTest Or goGlobals.Mode = enuMode.RealTime Then
                nDateRec = dpDate.FindRecordByDate(goGlobals.OT_Now)
            Else
                nDateRec = dpDate.NumRec - 1
            End If

            Me.ctlOptionChain.Initialize(moDP, nDateRec, positions, Nothing)

            ' Tag stores the result's own list, not the array copy given to the option chain.
            Me.tdbPositions.Tag = result.Positions

        Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeErrInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeErrInfo, True)
        End Try
    End Sub

#End Region

#Region " Translation "

    ''' <summary>
    ''' Sets the caption and tooltip text through TL so that they appear in the active language.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        MyBase.Text = TL("Option Finder")
        lblRankBy.Text = TL("Rank Positions by:")
        chkAutoSelect.Text = TL("Auto Select")
        chkApplyFilters.Text = TL("Apply Filters")
        chkAutoRun.Text = TL("Automatically Run Option Finder when Target is placed in chart.")
        cmdCancel.Text = TL("&Cancel")
        cmdTrade.Text = TL("&Trade")
        fraOptionPlans.Text = TL("Option Methods")
        fraPositions.Text = TL("Position Performance")
        cmdSettings.Text = TL("&Settings")
        cmdRunFinder.Text = TL("&Run")
        Me.ttMain.SetToolTip(Me.cmdCancel, TL("Click this to cancel the option finder session."))
        Me.ttMain.SetToolTip(Me.cmdTrade, TL("Click this to trade the selected option plan."))
        Me.ttMain.SetToolTip(Me.chkApplyFilters, TL("Check this to apply search filter settings."))
        Me.ttMain.SetToolTip(Me.cmdSettings, TL("Edit the Option Finder settings."))

    End Sub

#End Region


    ''' <summary>
    ''' This override has an empty body, so it adds no setup of its own.
    ''' </summary>
    Protected Overrides Sub InitializeNSComponents()

    End Sub

End Class
