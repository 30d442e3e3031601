' Handles the option finder control's user events: the settings boxes and check boxes, the plans
' and positions result grids, the prices grid, and the trade, cancel, settings and run buttons.
' Settings go to storage either through a short-lived CIni over the brokerage database or through
' moSettings.Save. When moSettings reports Dirty after the filter check box or the settings
' dialog, EnableFinderUI(False) follows. All three trade paths share one order: GetPlan picks a
' plan, the volatility handler is called with zero and bFinal True, and then OnTrade or
' OnTradePlan is raised with goMouse busy around it. Sorting and cell shading both read the data
' views' Sort strings, so the shaded columns follow the current sort.
Option Strict On
Option Explicit On

Imports VTIndicators100.Indicators
Imports VTUtility100.modUtility
Imports Microsoft.VisualBasic.Interaction
Imports DravoNo
Imports DravoNo.Enumerations
Imports Microsoft.VisualBasic.Strings
Imports DravoNo.modOptionMath
Imports EvveRen
Imports EvveRen.CDBUtils
Imports DravoNo.modGlobals
Imports DravoNo.modLocalize
Imports VTUtility100.modApplication
Imports System.Globalization
Imports DravoNo.modMain
Imports DravoNo.modOTError

Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase

    '------------------------------------------------------------------------------------------------------
#Region "Private data elements"

    ''' <summary>
    ''' Helpers over the plans and positions grids, declared WithEvents so this class can handle
    ''' their events; SelectRow on them restores a selection after sorting or ranking.
    ''' </summary>
    Private WithEvents moGridPlans As VTUtility100.CGrid
    Private WithEvents moGridPositions As VTUtility100.CGrid


#End Region
    '------------------------------------------------------------------------------------------------------
#Region "Settings UI"

    ''' <summary>
    ''' The value written is moSettings.CalcRiskMax rather than the box's text, so storage gets
    ''' whatever ValidateControls left in moSettings.
    ''' </summary>
    Private Sub txtMaxRisk_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxRisk.Leave
        Dim sNativeStack As String = String.Empty
        Try
            Dim oIni As VTUtility100.CIni

            ' A new CIni is opened on every Leave and disposed at the end of the Try.
            oIni = New VTUtility100.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

            ' A failed validation writes nothing, but the CIni is still disposed below.
            If ValidateControls() Then
                oIni.SaveData("OptionFinderSettings", "CalcRiskMax", moSettings.CalcRiskMax)
            End If

            oIni.Dispose()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            ' The When filter runs before the stack unwinds: only exceptions it accepts are logged
            ' here with sNativeStack appended, and any others propagate to the caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>The twin of txtMaxRisk_Leave: a valid max margin is kept in the settings.</summary>
    Private Sub txtMaxMargin_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxMargin.Leave
        Dim sNativeStack As String = String.Empty
        Try
            Dim oIni As VTUtility100.CIni

            oIni = New VTUtility100.CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)

            If ValidateControls() Then
                ' Same path as the risk box, keyed to CalcMarginMax.
                oIni.SaveData("OptionFinderSettings", "CalcMarginMax", moSettings.CalcMarginMax)
            End If

            oIni.Dispose()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Money boxes take digits, a decimal point and control keys; the underlier's quantity, digits
    ''' and control keys only.
    ''' </summary>
    Private Sub Numeric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMaxMargin.KeyPress, txtMaxRisk.KeyPress, txtUnderlierQuantity.KeyPress
        Dim sNativeStack As String = String.Empty
        Try
            ' Only the single key is checked, not the text already in the box, so a second '.' in
            ' a money box is let through as well.
            If e.KeyChar = "."c AndAlso sender IsNot txtUnderlierQuantity Then
                '  Allow '.'
            ElseIf Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                '  Allow all digits and editorial control characters.
            Else
                ' Handled = True drops the key before it reaches the box, e.g. '-' or 'a' in any
                ' of the three boxes, or '.' in txtUnderlierQuantity.
                e.Handled = True
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>Until the finder has run, its results (and the trade buttons) are not there to use.</summary>
    Private Sub ctlOptionFinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sNativeStack As String = String.Empty
        Try
            ' EnableFinderUI gets True only when mlistResults already holds a list at load time.
            EnableFinderUI(mlistResults IsNot Nothing)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>The grids lay themselves out; their rows keep their height and the selected ones stay in view.</summary>
    Private Sub ctlOptionFinder_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim sNativeStack As String = String.Empty
        Try
            ' Before mdvPositions is bound there is nothing to lay out, so neither helper runs.
            If mdvPositions Is Nothing Then Exit Sub
            UpdatePositionGridRowSize()
            KeepSelectedRowsInView()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub chkPlansShow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPlansShow.CheckedChanged
        Dim sNativeStack As String = String.Empty
        Try
            ' The caption names the other state: when checked, the view is filtered and the
            ' caption reads 'Show All', the choice a click would switch to.
            chkPlansShow.Text = CStr(TIIf(chkPlansShow.Checked, TL("Show All"), TL("Show Selected")))

            ' Checked limits mdvPlans to rows whose Test column equals the text 'True'; an empty
            ' filter shows every row.
            mdvPlans.RowFilter = CStr(TIIf(chkPlansShow.Checked, "[Test] = 'True'", ""))

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub cmbRankBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRankBy.SelectedIndexChanged
        Dim sNativeStack As String = String.Empty
        Dim sSelected As String
        Try
            ' The chosen template is read before RankResults so it can be reselected by name
            ' afterwards, not by its old row; sSelected is only set and read when auto-select is
            ' off.
            If Not chkAutoSelect.Checked Then sSelected = GetSelectedTemplate()

            ' Ranking runs in both cases; only the reselection afterwards differs.
            RankResults()

            If Not chkAutoSelect.Checked Then
                SelectTemplate(sSelected, True)
            Else
                ' With auto-select on, whatever ranks into row 0 becomes the selection; clearing
                ' first leaves row 0 as the only selected row.
                tdbPlans.SelectedRows.Clear()
                moGridPlans.SelectRow(0)
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

#End Region
    '------------------------------------------------------------------------------------------------------
#Region "Buttons"

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click, cmdCancelGrid.Click
        Dim sNativeStack As String = String.Empty
        Try
            ' Both cancel buttons only raise OnCancel; what cancelling does is up to the handler
            ' of that event.
            RaiseEvent OnCancel()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub cmdTrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTrade.Click, cmdTradeGrid.Click
        Dim sNativeStack As String = String.Empty
        Dim oPlan As DravoNo.ITradePlan
        Dim bAllOpt As Boolean
        Try
            ' A Nothing plan ends the click with no reset and no event; bAllOpt goes to the event
            ' as GetPlan left it.
            oPlan = GetPlan(bAllOpt)
            If oPlan Is Nothing Then Return

            ' Passing 0 with bFinal True sets the IV multiplier to zero in mfIVMultiplier, moDP
            ' and moSettings, disables the finder UI and refreshes the chart, all before the plan
            ' is raised.
            ctlVolatilitySlider_IVPercentChanged(0, True)

            If goMouse IsNot Nothing Then goMouse.Busy()
            Try
                ' Without open positions the plan is cut to its first step, removing from the end;
                ' e.g. a 3-step plan loses steps 3 then 2 and keeps step 1.
                If Not mbOpenPositions Then
                    While oPlan.Steps.Count > 1
                        oPlan.Steps.RemoveAt(oPlan.Steps.Count - 1)
                    End While
                End If

                ' Base and quantity are set on the plan object itself before the event handler
                ' receives it.
                oPlan.TradePlanBase = "Custom"
                oPlan.InitialQuantity = 100.0F

                RaiseEvent OnTrade(oPlan, bAllOpt)

            Finally
                ' Done sits in Finally so it pairs with Busy even when an OnTrade handler throws.
                If goMouse IsNot Nothing Then goMouse.Done()
            End Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub cmdTradePlan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTradePlan.Click
        Dim sNativeStack As String = String.Empty
        Dim oPlan As DravoNo.ITradePlan
        Dim bAllOpt As Boolean
        Try
            oPlan = GetPlan(bAllOpt)
            If oPlan Is Nothing Then Return

            ctlVolatilitySlider_IVPercentChanged(0, True)

            If goMouse IsNot Nothing Then goMouse.Busy()
            Try
                ' The plan goes out with all its steps and its own base and quantity, unlike
                ' cmdTrade_Click.
                RaiseEvent OnTradePlan(oPlan, bAllOpt)
            Finally
                If goMouse IsNot Nothing Then goMouse.Done()
            End Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

#End Region
    '------------------------------------------------------------------------------------------------------
#Region "Grids"

    Private Sub chkApplyFilters_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkApplyFilters.CheckedChanged
        Dim sNativeStack As String = String.Empty
        Try
            ' The check box value is copied in every time; the save and the UI disable below run
            ' only when moSettings reports Dirty.
            moSettings.ApplyFilters = chkApplyFilters.Checked

            If moSettings.Dirty Then
                moSettings.Save(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                ' Results computed under the old settings are shut off until the finder runs
                ' again.
                EnableFinderUI(False)
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub Grids_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbPositions.FormatText, tdbPlans.FormatText
        Dim sNativeStack As String = String.Empty
        Try
            ' Select Case True runs the first Case whose test is True, and the DataField match
            ' ignores case. Margin and TotalValue get the culture's currency symbol in front, e.g.
            ' 1500 shows as "$1500" under en-US; any other column raising this event gets the
            ' percent sign after, e.g. 12.5 shows as "12.5%". The value is joined as it comes,
            ' with no number formatting.
            Select Case True
                Case StrComp(e.Column.DataField, "Margin", CompareMethod.Text) = 0
                    e.Value = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & e.Value

                Case StrComp(e.Column.DataField, "TotalValue", CompareMethod.Text) = 0
                    e.Value = CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol & e.Value

                Case Else
                    e.Value = e.Value & CultureInfo.CurrentCulture.NumberFormat.PercentSymbol

            End Select

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPlans_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbPlans.AfterColUpdate
        Dim sNativeStack As String = String.Empty
        Try
            ' UpdateData commits the edited cell to the data source at once, so mdvPlans, and a
            ' Test filter on it, see the change without the user leaving the row.
            tdbPlans.UpdateData()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPlans_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbPlans.HeadClick
        Dim sNativeStack As String = String.Empty
        Try
            Dim nRow As Integer

            ' GetSort builds the sort string for the clicked column, and SetSortEx receives the
            ' view's new Sort so moPlansSort and mdvPlans agree.
            mdvPlans.Sort = moPlansSort.GetSort(tdbPlans.Splits(0).DisplayColumns(e.ColIndex))

            moPlansSort.SetSortEx(tdbPlans.Splits(0).DisplayColumns, mdvPlans.Sort)

            ' The selected index is taken before clearing and reselected after the sort, so the
            ' highlight stays on the same row position, e.g. row 2, which may now hold a different
            ' plan.
            If tdbPlans.SelectedRows.Count > 0 Then nRow = CType(tdbPlans.SelectedRows(0), Integer) Else nRow = -1

            tdbPlans.SelectedRows.Clear()

            ' The bounds check skips reselection when the old index is past the end of mdvPlans.
            If nRow >= 0 AndAlso nRow < mdvPlans.Count Then moGridPlans.SelectRow(nRow)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPositions_HeadClick(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbPositions.HeadClick
        Dim sNativeStack As String = String.Empty
        Try
            Dim nRow As Integer
            Dim oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn = tdbPositions.Splits(0).DisplayColumns(e.ColIndex)
            Dim sSort As String

            ' moPositionsSort keeps the column's shown DataField, while the view may sort on a
            ' different column, as chosen below.
            sSort = moPositionsSort.GetSort(oColumn)

            moPositionsSort.SetSortEx(tdbPositions.Splits(0).DisplayColumns, sSort)

            ' When 'Position' occurs after the first character of the sort string, the clicked
            ' column's bracketed name followed by a space is replaced with the same name plus
            ' 'Sort'. For example, "[Position] ASC" becomes "[PositionSort] ASC", and the view
            ' sorts on that column while the grid keeps showing Position.
            If sSort.IndexOf("Position", StringComparison.CurrentCultureIgnoreCase) > 0 Then
                mdvPositions.Sort = sSort.Replace("[" & oColumn.DataColumn.DataField & "] ", "[" & oColumn.DataColumn.DataField & "Sort] ")
            Else
                mdvPositions.Sort = sSort
            End If

            ' Same reselect-by-index step as for the plans grid.
            If tdbPositions.SelectedRows.Count > 0 Then nRow = CType(tdbPositions.SelectedRows(0), Integer) Else nRow = -1

            tdbPositions.SelectedRows.Clear()

            If nRow >= 0 AndAlso nRow < mdvPositions.Count Then moGridPositions.SelectRow(nRow)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPlans_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbPlans.FetchCellStyle
        Dim sNativeStack As String = String.Empty
        Try
            Dim nRow As Integer

            ' nRow is -1 with no selection, and no grid row has that index, so then no cell gets
            ' the black fore color.
            If tdbPlans.SelectedRows.Count > 0 Then nRow = CType(tdbPlans.SelectedRows(0), Integer) Else nRow = -1

            ' cmdTrade.Enabled is read as the sign that results are live. With results, cells of
            ' columns named in mdvPlans.Sort turn beige, and in the selected row their text turns
            ' black. Without results every cell turns light grey.
            If cmdTrade.Enabled Then
                If InStr(mdvPlans.Sort, e.Column.DataColumn.DataField, CompareMethod.Text) > 0 Then
                    e.CellStyle.BackColor = Color.Beige
                    If e.Row = nRow Then e.CellStyle.ForeColor = Color.Black
                End If
            Else
                e.CellStyle.BackColor = Color.LightGray
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPositions_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbPositions.FetchCellStyle
        Dim sNativeStack As String = String.Empty
        Try
            Dim nRow As Integer

            If tdbPositions.SelectedRows.Count > 0 Then nRow = CType(tdbPositions.SelectedRows(0), Integer) Else nRow = -1

            If cmdTrade.Enabled Then
                ' Same rule keyed to mdvPositions.Sort; InStr still finds a field such as
                ' "Position" inside "[PositionSort] ASC", so a column sorted through its companion
                ' is shaded too.
                If InStr(mdvPositions.Sort, e.Column.DataColumn.DataField, CompareMethod.Text) > 0 Then
                    e.CellStyle.BackColor = Color.Beige
                    If e.Row = nRow Then e.CellStyle.ForeColor = Color.Black
                End If
            Else
                e.CellStyle.BackColor = Color.LightGray
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPrices_AfterColUpdate(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles tdbPrices.AfterColUpdate
        Dim sNativeStack As String = String.Empty
        Try
            Dim nRow As Integer
            Dim dExpiration As Date
            Dim fStrike As Single
            Dim bCall As Boolean
            Dim nQty As Integer
            Dim sSymbol As String

            ' The loop stops at RowCount - 2, so the last row is never read, and with fewer than
            ' two rows there is nothing to send.
            If tdbPrices.RowCount < 2 Then Exit Sub

            For nRow = 0 To tdbPrices.RowCount - 2
                ' Rows with a null Expiration are skipped. Every other row sends its Trade
                ' quantity to the option chain keyed by expiration, strike and call flag, so all
                ' rows are resent after any single edit.
                If Not IsDBNull(tdbPrices(nRow, "Expiration")) Then
                    sSymbol = moDP.Symbol
                    dExpiration = CType(tdbPrices(nRow, "Expiration"), Date)
                    fStrike = CType(tdbPrices(nRow, "Strike"), Single)
                    bCall = CType(tdbPrices(nRow, "Call"), Boolean)
                    nQty = CInt(tdbPrices(nRow, "Trade"))

                    ctlOptionChain.UpdateOptionQuantity(dExpiration, fStrike, bCall, nQty)
                End If
            Next

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPositions_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tdbPositions.MouseUp, tdbPlans.MouseUp
        Dim sNativeStack As String = String.Empty
        Try
            ' Only a right-button release opens the menu, placed at the click point within the
            ' grid that was clicked; both result grids share mnuPosition.
            If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub

            mnuPosition.Show(CType(sender, Control), New Point(e.X, e.Y))

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbtdbPrices_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tdbPrices.MouseUp
        Dim sNativeStack As String = String.Empty
        Try
            If e.Button <> Windows.Forms.MouseButtons.Right Then Exit Sub

            ' The prices grid has its own menu, mnuPrices, under the same right-button rule.
            mnuPrices.Show(CType(sender, Control), New Point(e.X, e.Y))

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbPositions_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tdbPositions.DoubleClick, tdbPlans.DoubleClick
        Dim sNativeStack As String = String.Empty
        Dim bAllOpt As Boolean
        Try
            Dim oPlan As DravoNo.ITradePlan
            Dim mea As System.Windows.Forms.MouseEventArgs
            Dim nRow As Integer

            ' A disabled trade button means there are no live results, so a double-click does
            ' nothing.
            If Not cmdTrade.Enabled Then Exit Sub

            ' Only DoubleClick args that are MouseEventArgs carry a point; with any other args the
            ' whole trade is skipped.
            mea = TryCast(e, System.Windows.Forms.MouseEventArgs)

            If Not mea Is Nothing Then
                ' A negative row means the point is not on a data row, e.g. over the header, and
                ' the click is ignored; nRow is only this check, because the plan itself comes
                ' from GetPlan.
                nRow = CType(sender, C1.Win.C1TrueDBGrid.C1TrueDBGrid).RowContaining(mea.Y)

                If nRow < 0 Then Exit Sub

                oPlan = GetPlan(bAllOpt)
                If oPlan Is Nothing Then Return

                ctlVolatilitySlider_IVPercentChanged(0, True)

                If goMouse IsNot Nothing Then goMouse.Busy()
                Try
                    ' Steps are cut to one whatever mbOpenPositions is, and InitialQuantity is
                    ' left as the plan has it, unlike cmdTrade_Click.
                    While oPlan.Steps.Count > 1
                        oPlan.Steps.RemoveAt(oPlan.Steps.Count - 1)
                    End While
                    oPlan.TradePlanBase = "Custom"

                    RaiseEvent OnTrade(oPlan, bAllOpt)

                Finally
                    If goMouse IsNot Nothing Then goMouse.Done()
                End Try

            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

#End Region
    '------------------------------------------------------------------------------------------------------
#Region "Search Controls"

    Private Sub cmdSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSettings.Click
        Dim sNativeStack As String = String.Empty
        Try
            Dim oDialog As frmOptionFinderSettings
            Dim er As System.Windows.Forms.DialogResult

            ' A new dialog is built for each click, and Initialize(True) runs before SetValues
            ' copies moSettings into it.
            oDialog = New frmOptionFinderSettings
            oDialog.Initialize(True)

            oDialog.SetValues(moSettings)
            er = oDialog.ShowDialog(Me)

            ' Any result other than OK leaves moSettings untouched; after OK, saving and disabling
            ' follow only if GetValues left it Dirty.
            If er = System.Windows.Forms.DialogResult.OK Then
                oDialog.GetValues(moSettings)

                If moSettings.Dirty Then
                    moSettings.Save(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                    EnableFinderUI(False)
                End If
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub cmdRunFinder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRunFinder.Click
        Dim sNativeStack As String = String.Empty
        Try
            ' The search is run by RunFinder, which is passed True and the current mnDirection.
            RunFinder(True, mnDirection)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    Private Sub ctlVolatilitySlider_IVPercentChanged(ByVal fIVPercent As Single, ByVal bFinal As Boolean) Handles ctlVolatilitySlider.IVPercentChanged
        Dim sNativeStack As String = String.Empty
        Try
            ' The percentage is kept in three places, the field, the first parameter of moDP's
            ' volatility calculation and moSettings, and all three are set together here.
            mfIVMultiplier = fIVPercent
            ' The volatility calculation must be a CCalculationsBase; any other type throws an
            ' InvalidCastException, which reaches the catch below.
            CType(moDP.GetDPCalculation(enuDPCalculationType.Volatility, enuTerm.Any), CCalculationsBase).ParameterValue(0) = mfIVMultiplier
            moSettings.IVMultiplier = mfIVMultiplier

            ' Only a call with bFinal True disables the finder UI; other calls still update the
            ' multiplier, selection and chart.
            If bFinal Then EnableFinderUI(False)

            ' The positions selection handler is called directly so that what depends on the
            ' selected row is redone with the new multiplier.
            moGridPositions_SelectionChanged()

            ' The chart refresh is skipped while the control is hidden; it uses moDP's symbol,
            ' country, exchange and symbol type.
            If Me.Visible Then
                With moDP
                    moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                End With
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

#End Region
    '------------------------------------------------------------------------------------------------------

End Class
