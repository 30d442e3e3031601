' Shows a trading summary in five grids: pending trade-plan orders, open orders, executed orders,
' open positions and closed positions. Each grid is bound through a DataView to a DataTable that
' this control builds itself, so Initialize must run first. Initialize stores the collaborators,
' creates the tables, lays out and binds the grids from the ini settings, then fills the
' open-order, executed-order and closed-position tables from the lists passed in. Afterwards
' UpdateTradePlan refills the pending-order table and UpdatePosition refills the open-position
' table, and the bound grids follow the tables. The FormatText and FetchCellStyle handlers read
' the same DataViews by grid row index to show enum codes as text and to color P/L cells, and
' Terminate writes each grid's layout back to the ini.
Imports System.Runtime.InteropServices
Imports DravoNo.CPositionInfo
Imports DravoNo.modIndicatorLib
Imports DravoNo.modOTError
Imports VTUtility100.modUtility
Imports VTUtility100.modUtilityMain
Imports DravoNo.CTimeframeInfo
Imports DravoNo.CSelectionCriteria
Imports EvveRen

Public Class ctlTradeSummary
    Inherits DravoNo.ctlBase

    ' VT User Controls
    Private WithEvents moGridPendingOrders As VTUtility100.CGrid
    ''' <summary>
    ''' Like moGridPendingOrders above, each wrapper is declared WithEvents so Handles clauses can
    ''' attach to it. Each is created in its Init*Grid method around the matching tdbSummary* grid,
    ''' with single-row selection.
    ''' </summary>
    Private WithEvents moGridOpenOrders As VTUtility100.CGrid
    Private WithEvents moGridExecutedOrders As VTUtility100.CGrid
    Private WithEvents moGridOpenPositions As VTUtility100.CGrid
    Private WithEvents moGridClosedPositions As VTUtility100.CGrid

    ' Other declarations
    Private mdtPendingOrders As DataTable
    ''' <summary>
    ''' One table per grid, each with its own column set built in an Init*Data method. The Load*
    ''' methods clear and refill them, and the bound grids show the change without any further call.
    ''' </summary>
    Private mdtOpenOrders As DataTable
    Private mdtExecutedOrders As DataTable
    Private mdtOpenPositions As DataTable
    Private mdtClosedPositions As DataTable

    ''' <summary>
    ''' The grids are bound to these views rather than to the tables, and the formatting handlers
    ''' index them by grid row. Every grid sets AllowSort False and no filter is set here, so view
    ''' row order matches table row order.
    ''' </summary>
    Private mdvPendingOrders As DataView
    Private mdvOpenOrders As DataView
    Private mdvExecutedOrders As DataView
    Private mdvOpenPositions As DataView
    Private mdvClosedPositions As DataView

    ''' <summary>
    ''' moDP supplies symbols, the last record index and offset-based prices when pending orders are
    ''' built.
    ''' </summary>
    Private moOrderSupport As DravoNo.IOrderSupport
    Private moDP As DravoNo.CNSDPBase

    Private mnCurrentStep As Integer
    Private mnCurrentCondition As Integer
    ''' <summary>
    ''' Passed through to CTradePlanUtils.GetConditionLevel together with maoPositions when a
    ''' condition's level is computed.
    ''' </summary>
    Private moIndicatorLib As DravoNo.CIndicatorLibBase
    Private maoPositions() As DravoNo.CPositionInfo
    Protected Overrides Sub TranslateForm()

    End Sub
    ''' <summary>
    ''' Shows the pending-order grid's OrderAction and OrderType cells as text instead of their
    ''' stored Short codes. The grid raises this event only for columns whose NumberFormat is
    ''' "FormatText Event", which InitPendingOrdersGrid sets for exactly these two.
    ''' </summary>
    Private Sub tdbPendingOrders_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbSummaryPendingOrders.FormatText
        Dim sCalid As String

        ' sCalid starts empty and is handed to the exception filter below; whatever it holds
        ' afterwards is appended to the logged stack text.
        sCalid = String.Empty

        Try


            Dim eOrderAction As enuOrderAction
            Dim eOrderType As enuOrderType
            Dim sColumnName As String

            sColumnName = e.Column.DataField

            ' e.Row indexes the DataView, so rows outside it are left with the grid's own text.
            If e.Row < 0 Or e.Row >= mdvPendingOrders.Count Then Exit Sub

            ' The match is case-insensitive against the column's DataField, not its caption. The
            ' Short cell value is converted to the enum before being turned into display text.
            If StrComp(sColumnName, "OrderAction", CompareMethod.Text) = 0 Then
                eOrderAction = mdvPendingOrders.Item(e.Row).Item(sColumnName)
                e.Value = EvveRen.COrderUtils.OrderActionToString(eOrderAction)
                Exit Sub
            End If

            If StrComp(sColumnName, "OrderType", CompareMethod.Text) = 0 Then
                eOrderType = mdvPendingOrders.Item(e.Row).Item(sColumnName)
                e.Value = EvveRen.COrderUtils.OrderTypeToString(eOrderType)
                Exit Sub
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            ' Only exceptions the filter accepts reach this block; any others propagate to the
            ' grid that raised the event.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, True)


        End Try
    End Sub
    ''' <summary>
    ''' Same text conversion as the pending-order handler, read from mdvOpenOrders.
    ''' </summary>
    Private Sub tdbOpenOrders_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbSummaryOpenOrders.FormatText
        Dim sCalid As String

        sCalid = String.Empty

        Try


            Dim eOrderAction As enuOrderAction
            Dim eOrderType As enuOrderType
            Dim sColumnName As String

            sColumnName = e.Column.DataField

            ' Guards the mdvOpenOrders lookup below.
            If e.Row < 0 Or e.Row >= mdvOpenOrders.Count Then Exit Sub

            If StrComp(sColumnName, "OrderAction", CompareMethod.Text) = 0 Then
                eOrderAction = mdvOpenOrders.Item(e.Row).Item(sColumnName)
                e.Value = EvveRen.COrderUtils.OrderActionToString(eOrderAction)
                Exit Sub
            End If

            If StrComp(sColumnName, "OrderType", CompareMethod.Text) = 0 Then
                eOrderType = mdvOpenOrders.Item(e.Row).Item(sColumnName)
                e.Value = EvveRen.COrderUtils.OrderTypeToString(eOrderType)
                Exit Sub
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, True)


        End Try

    End Sub
    ''' <summary>
    ''' Same text conversion as the pending-order handler, read from mdvExecutedOrders.
    ''' </summary>
    Private Sub tdbExecutedOrders_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles tdbSummaryExecutedOrders.FormatText
        Dim sCalid As String

        sCalid = String.Empty

        Try

            Dim eOrderAction As enuOrderAction
            Dim eOrderType As enuOrderType
            Dim sColumnName As String

            sColumnName = e.Column.DataField

            If e.Row < 0 Or e.Row >= mdvExecutedOrders.Count Then Exit Sub

            If StrComp(sColumnName, "OrderAction", CompareMethod.Text) = 0 Then
                eOrderAction = mdvExecutedOrders.Item(e.Row).Item(sColumnName)
                e.Value = EvveRen.COrderUtils.OrderActionToString(eOrderAction)
                Exit Sub
            End If

            If StrComp(sColumnName, "OrderType", CompareMethod.Text) = 0 Then
                eOrderType = mdvExecutedOrders.Item(e.Row).Item(sColumnName)
                e.Value = EvveRen.COrderUtils.OrderTypeToString(eOrderType)
                Exit Sub
            End If


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, True)


        End Try
    End Sub
    ''' <summary>
    ''' Colors the Current P/L cell by sign. The grid raises this event only for display columns
    ''' with FetchStyle set, which InitOpenPositionsGrid does for that column alone; the DataField
    ''' check below still filters by name.
    ''' </summary>
    Private Sub tdbSummaryOpenPositions_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbSummaryOpenPositions.FetchCellStyle
        Dim sCalid As String

        sCalid = String.Empty

        Try

            Dim sColumnName As String
            Dim dData As Double

            sColumnName = e.Column.DataColumn.DataField

            If e.Row < 0 Or e.Row >= mdvOpenPositions.Count Then Exit Sub

            If sColumnName.CompareTo("CurrentPL") = 0 Then
                ' Rounding to two decimals first keeps tiny values neutral. For example, 0.004
                ' rounds to 0.00 and stays black, while -0.006 rounds to -0.01 and turns red.
                dData = Math.Round(CDbl(mdvOpenPositions.Item(e.Row).Item(sColumnName)), 2)
                If dData > 0 Then
                    e.CellStyle.ForeColor = Color.Green
                ElseIf dData < 0 Then
                    e.CellStyle.ForeColor = Color.Red
                Else
                    e.CellStyle.ForeColor = Color.Black
                End If
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, True)

        End Try
    End Sub
    ''' <summary>
    ''' Same sign coloring as the open-position handler, applied to Realized P/L of closed
    ''' positions.
    ''' </summary>
    Private Sub tdbSummaryClosedPositions_FetchCellStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchCellStyleEventArgs) Handles tdbSummaryClosedPositions.FetchCellStyle
        Dim sCalid As String

        sCalid = String.Empty

        Try

            Dim sColumnName As String
            Dim dData As Double
            sColumnName = e.Column.DataColumn.DataField

            If e.Row < 0 Or e.Row >= mdvClosedPositions.Count Then Exit Sub

            If sColumnName.CompareTo("RealizedPL") = 0 Then
                ' With the same rounding, 0.004 shows black and -0.006 shows red.
                dData = Math.Round(CDbl(mdvClosedPositions.Item(e.Row).Item(sColumnName)), 2)
                If dData > 0 Then
                    e.CellStyle.ForeColor = Color.Green
                ElseIf dData < 0 Then
                    e.CellStyle.ForeColor = Color.Red
                Else
                    e.CellStyle.ForeColor = Color.Black
                End If
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, True)

        End Try
    End Sub
    ''' <summary>
    ''' Reads the Step index of the selected pending-order row.
    ''' </summary>
    Private Sub moGridPendingOrders_SelectionChanged() Handles moGridPendingOrders.SelectionChanged
        Dim sCalid As String

        sCalid = String.Empty

        Try

            Dim nIndex As Integer

            ' SelectedRows(0) is the first selected grid row. When nothing is selected, -1 is used
            ' so the bounds check below rejects it.
            If tdbSummaryPendingOrders.SelectedRows.Count > 0 Then
                nIndex = tdbSummaryPendingOrders.SelectedRows(0)
            Else
                nIndex = -1
            End If

            If nIndex >= 0 AndAlso nIndex < mdvPendingOrders.Count Then
                Dim nStep As Integer = mdvPendingOrders.Item(nIndex).Item("Step")
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, True)

        End Try
    End Sub
    ''' <summary>
    ''' Must be called before any other public method, because it creates the tables and views that
    ''' all the other methods use. It stores the order support, indicator library and data provider,
    ''' builds and binds the five grids, then loads three of them from the given lists.
    ''' </summary>
    Public Sub Initialize(ByVal oOrderSupport As DravoNo.IOrderSupport, _
                          ByVal oIndicatorLib As DravoNo.CIndicatorLibBase, ByVal oDP As DravoNo.CNSDPBase, _
                          ByVal listOpenOrders As List(Of DravoNo.IOrder), _
                          ByVal listExecutedOrders As List(Of DravoNo.IOrder), _
                          ByVal listClosedPositions As List(Of DravoNo.IPosition), _
                          ByVal oIni As VTUtility100.CIni)

        Dim sCalid As String

        sCalid = String.Empty

        Try

            ' These references are kept for later calls. moDP and moIndicatorLib are read each
            ' time UpdateTradePlan rebuilds pending orders.
            moOrderSupport = oOrderSupport
            moIndicatorLib = oIndicatorLib
            moDP = oDP

            ' Initialize grid sources
            InitPendingOrdersData()
            ' The tables come before the grids because each Init*Grid binds its grid to the view
            ' created here; in the reverse order the binding would receive Nothing.
            InitOpenOrdersData()
            InitExecutedOrdersData()
            InitOpenPositionsData()
            InitClosedPositionsData()

            ' Initialize grid displays
            InitPendingOrdersGrid(oIni)
            ' The grids are laid out and bound before any rows are added, so the loads below show
            ' up through the binding.
            InitOpenOrdersGrid(oIni)
            InitExecutedOrdersGrid(oIni)
            InitOpenPositionsGrid(oIni)
            InitClosedPositionsGrid(oIni)

            ' Display data
            LoadOpenOrders(listOpenOrders)
            ' Pending orders and open positions are not loaded here. They wait for UpdateTradePlan
            ' and UpdatePosition.
            LoadExecutedOrders(listExecutedOrders)
            LoadClosedPositions(listClosedPositions)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            ' Unlike the grid event handlers, which pass True as the last argument, the public
            ' entry points pass False.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, False)

        End Try
    End Sub
    ''' <summary>
    ''' Writes the layout of all five grids to the ini. This is the counterpart of the LoadGrid
    ''' calls in the Init*Grid methods, and it is not wrapped in the exception filter.
    ''' </summary>
    Friend Sub Terminate(ByVal oIni As VTUtility100.CIni)
        VTUtility100.CGrid.SaveGrid(oIni, tdbSummaryPendingOrders)
        VTUtility100.CGrid.SaveGrid(oIni, tdbSummaryOpenOrders)
        VTUtility100.CGrid.SaveGrid(oIni, tdbSummaryExecutedOrders)
        VTUtility100.CGrid.SaveGrid(oIni, tdbSummaryOpenPositions)
        VTUtility100.CGrid.SaveGrid(oIni, tdbSummaryClosedPositions)
    End Sub
    ''' <summary>
    ''' Rebuilds the pending-order rows from the plan's current step. See LoadPendingTPOrders for
    ''' the cases where the table is left as it was.
    ''' </summary>
    Public Sub UpdateTradePlan(ByVal oTradePlan As DravoNo.ITradePlan, ByVal nSelectedStep As Integer, ByVal nSelectedCondition As Integer)
        Dim sCalid As String

        sCalid = String.Empty

        Try

            LoadPendingTPOrders(oTradePlan)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, False)

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the open-position rows from the manager's positions. A Nothing manager leaves the
    ''' grid empty.
    ''' </summary>
    Public Sub UpdatePosition(ByVal oPositionManager As DravoNo.IPositionManager)
        Dim sCalid As String

        sCalid = String.Empty

        Try


            LoadOpenPositions(oPositionManager)


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sCalid)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCalid, False)


        End Try
    End Sub

    ''' <summary>
    ''' Step, Condition and Order hold the indices of each order within the trade plan. OrderAction
    ''' and OrderType hold enum codes that the FormatText handler turns into text, and LastExecution
    ''' holds the entry level used for offset prices.
    ''' </summary>
    Private Sub InitPendingOrdersData()
        mdtPendingOrders = New DataTable("PendingOrders")

        mdtPendingOrders.Columns.Add("Step", GetType(Integer))
        mdtPendingOrders.Columns.Add("Condition", GetType(Integer))
        mdtPendingOrders.Columns.Add("Order", GetType(Integer))
        mdtPendingOrders.Columns.Add("Symbol", GetType(String))
        mdtPendingOrders.Columns.Add("Quantity", GetType(Single))
        mdtPendingOrders.Columns.Add("OrderAction", GetType(Short))
        mdtPendingOrders.Columns.Add("OrderType", GetType(Short))
        mdtPendingOrders.Columns.Add("LimitPrice", GetType(Double))
        mdtPendingOrders.Columns.Add("StopPrice", GetType(Double))
        mdtPendingOrders.Columns.Add("LastExecution", GetType(Double))

        mdvPendingOrders = New DataView(mdtPendingOrders)

    End Sub
    ''' <summary>
    ''' Same order layout as the executed-order table, except that the last column is LastPrice.
    ''' </summary>
    Private Sub InitOpenOrdersData()
        mdtOpenOrders = New DataTable("OpenOrders")

        mdtOpenOrders.Columns.Add("OrderNumber", GetType(String))
        mdtOpenOrders.Columns.Add("Symbol", GetType(String))
        mdtOpenOrders.Columns.Add("Quantity", GetType(Single))
        mdtOpenOrders.Columns.Add("OrderAction", GetType(Short))
        mdtOpenOrders.Columns.Add("OrderType", GetType(Short))
        mdtOpenOrders.Columns.Add("LimitPrice", GetType(Double))
        mdtOpenOrders.Columns.Add("StopPrice", GetType(Double))
        mdtOpenOrders.Columns.Add("LastPrice", GetType(Double))

        mdvOpenOrders = New DataView(mdtOpenOrders)

    End Sub
    ''' <summary>
    ''' ExecutedPrice is filled from each order's ExecutionPrice.
    ''' </summary>
    Private Sub InitExecutedOrdersData()
        mdtExecutedOrders = New DataTable("ExecutedOrders")

        mdtExecutedOrders.Columns.Add("OrderNumber", GetType(String))
        mdtExecutedOrders.Columns.Add("Symbol", GetType(String))
        mdtExecutedOrders.Columns.Add("Quantity", GetType(Single))
        mdtExecutedOrders.Columns.Add("OrderAction", GetType(Short))
        mdtExecutedOrders.Columns.Add("OrderType", GetType(Short))
        mdtExecutedOrders.Columns.Add("LimitPrice", GetType(Double))
        mdtExecutedOrders.Columns.Add("StopPrice", GetType(Double))
        mdtExecutedOrders.Columns.Add("ExecutedPrice", GetType(Double))

        mdvExecutedOrders = New DataView(mdtExecutedOrders)

    End Sub
    ''' <summary>
    ''' SymbolType is stored with its enum type. CurrentPL is the column that FetchCellStyle colors.
    ''' </summary>
    Private Sub InitOpenPositionsData()
        mdtOpenPositions = New DataTable("OpenPositions")

        mdtOpenPositions.Columns.Add("Symbol", GetType(String))
        mdtOpenPositions.Columns.Add("SymbolType", GetType(DravoNo.enuSymbolType))
        mdtOpenPositions.Columns.Add("EntryDate", GetType(Date))
        mdtOpenPositions.Columns.Add("EntryPrice", GetType(Double))
        mdtOpenPositions.Columns.Add("Quantity", GetType(Single))
        mdtOpenPositions.Columns.Add("CurrentPL", GetType(Double))

        mdvOpenPositions = New DataView(mdtOpenPositions)

    End Sub
    ''' <summary>
    ''' Only positions that LoadClosedPositions accepts as fully closed get a row here. RealizedPL
    ''' is colored by FetchCellStyle.
    ''' </summary>
    Private Sub InitClosedPositionsData()
        mdtClosedPositions = New DataTable("ClosedPositions")

        mdtClosedPositions.Columns.Add("Symbol", GetType(String))
        mdtClosedPositions.Columns.Add("ExitDate", GetType(Date))
        mdtClosedPositions.Columns.Add("EntryPrice", GetType(Double))
        mdtClosedPositions.Columns.Add("ExitPrice", GetType(Double))
        mdtClosedPositions.Columns.Add("RealizedPL", GetType(Double))

        mdvClosedPositions = New DataView(mdtClosedPositions)

    End Sub
    ''' <summary>
    ''' These widths go to LoadGrid together with the ini, one per entry in the array.
    ''' </summary>
    Private Sub InitPendingOrdersGrid(ByVal oIni As VTUtility100.CIni)
        Dim anColumnWidths() As Integer = {115, 50, 73, 111, 100, 60}

        VTUtility100.CGrid.InitGrid(tdbSummaryPendingOrders)
        VTUtility100.CGrid.LoadGrid(oIni, tdbSummaryPendingOrders, anColumnWidths)
        ' The wrapper gives single-row selection and raises SelectionChanged, which is handled
        ' above.
        moGridPendingOrders = New VTUtility100.CGrid(tdbSummaryPendingOrders, VTUtility100.CGrid.enuMultiSelect.SingleSelect, True)
        moGridPendingOrders.PageOneRow = True
        tdbSummaryPendingOrders.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        tdbSummaryPendingOrders.AllowColSelect = False
        ' Display columns are looked up by caption ("Order Action"), while the FormatText handlers
        ' match on DataField ("OrderAction"). This special NumberFormat value makes the grid raise
        ' FormatText for the column.
        tdbSummaryPendingOrders.Splits(0).DisplayColumns("Order Action").DataColumn.NumberFormat = "FormatText Event"
        tdbSummaryPendingOrders.Splits(0).DisplayColumns("Order Type").DataColumn.NumberFormat = "FormatText Event"
        ' Sorting is turned off so grid row indices stay aligned with DataView row order, which
        ' the event handlers rely on.
        tdbSummaryPendingOrders.AllowSort = False
        tdbSummaryPendingOrders.SetDataBinding(mdvPendingOrders, "", True)

    End Sub
    Private Sub InitOpenOrdersGrid(ByVal oIni As VTUtility100.CIni)
        Dim anColumnWidths() As Integer = {115, 72, 71, 105, 80, 60}

        VTUtility100.CGrid.InitGrid(tdbSummaryOpenOrders)
        VTUtility100.CGrid.LoadGrid(oIni, tdbSummaryOpenOrders, anColumnWidths)
        moGridOpenOrders = New VTUtility100.CGrid(tdbSummaryOpenOrders, VTUtility100.CGrid.enuMultiSelect.SingleSelect, True)
        moGridOpenOrders.PageOneRow = True
        tdbSummaryOpenOrders.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        tdbSummaryOpenOrders.AllowColSelect = False
        tdbSummaryOpenOrders.Splits(0).DisplayColumns("Order Action").DataColumn.NumberFormat = "FormatText Event"
        tdbSummaryOpenOrders.Splits(0).DisplayColumns("Order Type").DataColumn.NumberFormat = "FormatText Event"
        tdbSummaryOpenOrders.AllowSort = False
        tdbSummaryOpenOrders.SetDataBinding(mdvOpenOrders, "", True)

    End Sub
    Private Sub InitExecutedOrdersGrid(ByVal oIni As VTUtility100.CIni)
        Dim anColumnWidths() As Integer = {115, 50, 74, 105, 80, 80, 60}

        VTUtility100.CGrid.InitGrid(tdbSummaryExecutedOrders)
        VTUtility100.CGrid.LoadGrid(oIni, tdbSummaryExecutedOrders, anColumnWidths)
        moGridExecutedOrders = New VTUtility100.CGrid(tdbSummaryExecutedOrders, VTUtility100.CGrid.enuMultiSelect.SingleSelect, True)
        moGridExecutedOrders.PageOneRow = True
        tdbSummaryExecutedOrders.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        tdbSummaryExecutedOrders.AllowColSelect = False
        tdbSummaryExecutedOrders.Splits(0).DisplayColumns("Order Action").DataColumn.NumberFormat = "FormatText Event"
        tdbSummaryExecutedOrders.Splits(0).DisplayColumns("Order Type").DataColumn.NumberFormat = "FormatText Event"
        tdbSummaryExecutedOrders.AllowSort = False
        tdbSummaryExecutedOrders.SetDataBinding(mdvExecutedOrders, "", True)

    End Sub
    ''' <summary>
    ''' Five widths for the open-position grid. FetchStyle is set below so that P/L coloring works.
    ''' </summary>
    Private Sub InitOpenPositionsGrid(ByVal oIni As VTUtility100.CIni)
        Dim anColumnWidths() As Integer = {115, 140, 92, 73, 60}

        VTUtility100.CGrid.InitGrid(tdbSummaryOpenPositions)
        VTUtility100.CGrid.LoadGrid(oIni, tdbSummaryOpenPositions, anColumnWidths)
        moGridOpenPositions = New VTUtility100.CGrid(tdbSummaryOpenPositions, VTUtility100.CGrid.enuMultiSelect.SingleSelect, True)
        moGridOpenPositions.PageOneRow = True
        tdbSummaryOpenPositions.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        tdbSummaryOpenPositions.AllowColSelect = False
        tdbSummaryOpenPositions.AllowSort = False
        ' Without this flag the grid would not raise FetchCellStyle, and Current P/L would keep
        ' its default color.
        tdbSummaryOpenPositions.Splits(0).DisplayColumns("Current P/L").FetchStyle = True
        tdbSummaryOpenPositions.SetDataBinding(mdvOpenPositions, "", True)

    End Sub
    Private Sub InitClosedPositionsGrid(ByVal oIni As VTUtility100.CIni)
        Dim anColumnWidths() As Integer = {115, 142, 90, 103, 60}

        VTUtility100.CGrid.InitGrid(tdbSummaryClosedPositions)
        VTUtility100.CGrid.LoadGrid(oIni, tdbSummaryClosedPositions, anColumnWidths)
        moGridClosedPositions = New VTUtility100.CGrid(tdbSummaryClosedPositions, VTUtility100.CGrid.enuMultiSelect.SingleSelect, True)
        moGridClosedPositions.PageOneRow = True
        tdbSummaryClosedPositions.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        tdbSummaryClosedPositions.AllowColSelect = False
        tdbSummaryClosedPositions.AllowSort = False
        ' Turns on FetchCellStyle for Realized P/L only.
        tdbSummaryClosedPositions.Splits(0).DisplayColumns("Realized P/L").FetchStyle = True
        tdbSummaryClosedPositions.SetDataBinding(mdvClosedPositions, "", True)

    End Sub
    ''' <summary>
    ''' Lists the not-yet-submitted orders of the plan's current step. For each entry or exit
    ''' condition it computes a level once, then adds each order that qualifies. All orders share
    ''' one entry level and one end record.
    ''' </summary>
    Private Sub LoadPendingTPOrders(ByVal oTradePlan As DravoNo.ITradePlan)
        Dim nStep As Integer
        Dim nCondition As Integer
        Dim nOrder As Integer
        Dim nEntryRec As Integer
        Dim nEndRec As Integer
        Dim oCondition As DravoNo.ITradeCondition
        Dim dEntryLevel As Double
        Dim fVirtualLevel As Single
        Dim bLongSide As Boolean
        Dim bValidVirtualLevel As Boolean
        Dim oOrder As DravoNo.ITradePlanOrder
        Dim oStep As DravoNo.ITradeStep

        ' On each of these early exits the existing pending rows stay in place. The table is
        ' cleared only once the current step index is known to be within the Steps range.
        If oTradePlan Is Nothing Then Exit Sub
        If oTradePlan.CurrentStep < 0 Then Exit Sub
        If oTradePlan.CurrentStep >= oTradePlan.Steps.Count Then Exit Sub

        mdtPendingOrders.Clear()

        oStep = oTradePlan.Steps(oTradePlan.CurrentStep)

        ' The step's start record and the last data record bound the window used to compute
        ' condition levels. nEndRec is also the record used for option lookup and offset prices.
        nEntryRec = CTradePlanUtils.GetStepStartRec(oStep, moDP)
        nEndRec = CTradePlanUtils.GetLastRec(moDP)
        ' Get previous entry level
        dEntryLevel = oTradePlan.GetRecentOrderLevel(oTradePlan.UnderlyerLegID, moDP, nEndRec)

        ' With an underlyer leg, the direction comes from that leg's expected quantity at the
        ' current step; zero counts as long. Without one, the plan's own LongSide flag decides.
        If oTradePlan.UnderlyerLegID >= 0 Then
            bLongSide = (oTradePlan.GetExpectedLegQuantity(oTradePlan.UnderlyerLegID, oTradePlan.CurrentStep) >= 0)
        Else
            bLongSide = oTradePlan.LongSide
        End If

        ' Execute every conditions
        For nCondition = 0 To oStep.Conditions.Count - 1
            ' Conditions of any type other than entry and exit are skipped entirely. Their orders
            ' never appear in the table.
            oCondition = oStep.Conditions.Item(nCondition)
            If oCondition.ConditionType = enuConditionType.EntryCondition OrElse oCondition.ConditionType = enuConditionType.ExitCondition Then

                'Calculates the value of the condition
                fVirtualLevel = CTradePlanUtils.GetConditionLevel(oCondition, maoPositions, moDP, moIndicatorLib, bLongSide, nEntryRec, nEndRec, dEntryLevel)

                'Orders associated to the condition
                For nOrder = 0 To oCondition.Orders.Count - 1
                    oOrder = oCondition.Orders.Item(nOrder)
                    ' Submitted orders are excluded. An order has a valid virtual level when it is
                    ' a stop order whose stop offset is in OFFSET_VALUE units, or a limit order
                    ' whose limit offset is. For example, a limit order with a non-value limit
                    ' offset unit on an exit condition is not listed.
                    If oOrder.OrderSubmitted = False Then
                        ' Only virtual order type will be processed here
                        If (COrderUtils.IsStopOrder(oOrder.OrderType) AndAlso oOrder.StopOffsetUnit = enuOffsetUnit.OFFSET_VALUE) OrElse (COrderUtils.IsLimitOrder(oOrder.OrderType) AndAlso oOrder.LimitOffsetUnit = enuOffsetUnit.OFFSET_VALUE) Then
                            bValidVirtualLevel = True
                        Else
                            bValidVirtualLevel = False
                        End If

                        ' Entry conditions are always displayed, other conditions only with a valid virtual level
                        If oCondition.ConditionType = enuConditionType.EntryCondition OrElse bValidVirtualLevel = True Then
                            ' The quantity is derived from the plan's InitialQuantity, not from
                            ' the order itself. nCondition and nOrder are the loop indices, so
                            ' they match the plan's collections.
                            AddPendingOrder(oOrder, oTradePlan.InitialQuantity, oTradePlan.CurrentStep, nCondition, nOrder, nEndRec, dEntryLevel, fVirtualLevel)
                        End If
                    End If
                Next nOrder
            End If
        Next nCondition
    End Sub
    ''' <summary>
    ''' Builds one pending-order row. The symbol and quantity depend on the order class: equity and
    ''' the two spread legs use the data provider (or its pair providers), and any other class is
    ''' treated as an option contract.
    ''' </summary>
    Private Sub AddPendingOrder(ByVal oTPOrder As DravoNo.ITradePlanOrder, ByVal fInitialQuantity As Single, _
                                ByVal nStep As Integer, ByVal nCondition As Integer, _
                                ByVal nOrder As Integer, ByVal nEndRec As Integer, _
                                ByVal dEntryPrice As Double, ByVal fVirtualLevel As Single)
        Dim oDataRow As DataRow
        Const SYMBOL_SPREAD_LEGA As String = "SPREAD LEG A"
        Const SYMBOL_SPREAD_LEGB As String = "SPREAD LEG B"

        oDataRow = mdtPendingOrders.NewRow

        ' Stores the plan position of the order so the row can be traced back to its step,
        ' condition and order.
        oDataRow("Step") = nStep
        oDataRow("Condition") = nCondition
        oDataRow("Order") = nOrder

        With oTPOrder
            If .OrderClass = DravoNo.IOrder.enuOrderClass.ORDER_CLASS_TRADEPLANEQUITY Then
                ' In CREATORMODE, TIIf receives a placeholder instead of the data provider's
                ' symbol; the spread-leg branches below use their own placeholder constants.
                oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, moDP.Symbol, "SYM")
                ' Fix truncates toward zero. For example, an initial quantity of 333 at 50 percent
                ' gives 166.5, which is stored as 166.
                oDataRow("Quantity") = Fix(fInitialQuantity * (.QuantityPercent / 100))

            ElseIf .OrderClass = DravoNo.IOrder.enuOrderClass.ORDER_CLASS_TRADEPLANSPREADLEGA Then
                oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, moDP.PairDP1.Symbol, SYMBOL_SPREAD_LEGA)
                oDataRow("Quantity") = Fix(fInitialQuantity * (.QuantityPercent / 100))

            ElseIf .OrderClass = DravoNo.IOrder.enuOrderClass.ORDER_CLASS_TRADEPLANSPREADLEGB Then
                oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, moDP.PairDP2.Symbol, SYMBOL_SPREAD_LEGB)
                oDataRow("Quantity") = Fix(fInitialQuantity * (.QuantityPercent / 100))

            Else
                Dim oContract As DravoNo.IOption

                ' For option classes, the contract is resolved at the last record, so it can
                ' differ from one UpdateTradePlan call to the next.
                oContract = .GetOptionContract(moDP, nEndRec)
                If Not (oContract Is Nothing) Then
                    oDataRow("Symbol") = VTUtility100.modOptionsUtils.OptionContractDescriptionShort(oContract.Symbol, False)
                    ' The quantity is divided by the contract unit. For example, an initial
                    ' quantity of 1000 at 25 percent gives 250, and with a unit of 100 that is
                    ' 2.5, stored as 2.
                    oDataRow("Quantity") = Fix((fInitialQuantity * (.QuantityPercent / 100)) / oContract.Unit)

                Else
                    ' When no contract resolves, the row is still added, with a marker symbol and
                    ' zero quantity.
                    oDataRow("Symbol") = "UKN OPT"
                    oDataRow("Quantity") = 0

                End If
            End If

            ' Enum codes are stored as they are. The FormatText handler converts them to text when
            ' the row is displayed.
            oDataRow("OrderAction") = .OrderAction
            oDataRow("OrderType") = .OrderType

            If COrderUtils.IsLimitOrder(.OrderType) Then
                ' The limit price comes from the order's limit offset, direction and unit applied
                ' relative to the entry level at nEndRec. A non-limit order shows 0.
                oDataRow("LimitPrice") = COrderUtils.GetPriceFromOffset(moDP, nEndRec, .ATRPeriods, .LimitOffset, .LimitOffsetDirection, .LimitOffsetUnit, dEntryPrice, True)

            Else
                oDataRow("LimitPrice") = 0

            End If

            ' The stop price is checked independently of the limit price. An order type that
            ' counts as both stop and limit therefore gets both prices filled.
            If COrderUtils.IsStopOrder(.OrderType) Then
                oDataRow("StopPrice") = COrderUtils.GetPriceFromOffset(moDP, nEndRec, .ATRPeriods, .StopOffset, .StopOffsetDirection, .StopOffsetUnit, dEntryPrice, True)


            Else
                oDataRow("StopPrice") = 0

            End If

            ' Shows the entry level that both offset prices were computed from.
            oDataRow("LastExecution") = dEntryPrice

            mdtPendingOrders.Rows.Add(oDataRow)
        End With
    End Sub
    ''' <summary>
    ''' Replaces all open-order rows with one row per order in the list, in list order. The list
    ''' itself must not be Nothing, since For Each would throw on it.
    ''' </summary>
    Private Sub LoadOpenOrders(ByVal listOpenOrders As List(Of DravoNo.IOrder))
        Dim oOrder As DravoNo.IOrder

        mdtOpenOrders.Clear()

        For Each oOrder In listOpenOrders
            Dim oDataRow As DataRow

            oDataRow = mdtOpenOrders.NewRow

            With oOrder
                oDataRow("OrderNumber") = .OrderNumber

                ' Non-option orders show their own symbol, or the "SYM" placeholder in
                ' CREATORMODE. Options show a short contract description, or "UKN OPT" when no
                ' contract is attached.
                If .SymbolType <> DravoNo.enuSymbolType.Option Then
                    oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, .Symbol, "SYM")

                ElseIf Not (.OptionContract Is Nothing) Then
                    oDataRow("Symbol") = VTUtility100.modOptionsUtils.OptionContractDescriptionShort(.OptionContract.Symbol, False)

                Else
                    oDataRow("Symbol") = "UKN OPT"

                End If

                ' These values are copied from the order unchanged, with no rounding or scaling,
                ' unlike the pending-order quantities.
                oDataRow("Quantity") = .Quantity
                oDataRow("OrderAction") = .OrderAction
                oDataRow("OrderType") = .OrderType
                oDataRow("LimitPrice") = .LimitPrice
                oDataRow("StopPrice") = .StopPrice
                oDataRow("LastPrice") = .LastPrice

            End With

            mdtOpenOrders.Rows.Add(oDataRow)

        Next oOrder
    End Sub
    ''' <summary>
    ''' Same row building as LoadOpenOrders, except that the last column takes the order's
    ''' ExecutionPrice.
    ''' </summary>
    Private Sub LoadExecutedOrders(ByVal listExecutedOrders As List(Of DravoNo.IOrder))
        Dim oOrder As DravoNo.IOrder
        mdtExecutedOrders.Clear()

        For Each oOrder In listExecutedOrders
            Dim oDataRow As DataRow

            oDataRow = mdtExecutedOrders.NewRow

            With oOrder
                oDataRow("OrderNumber") = .OrderNumber

                If .SymbolType <> DravoNo.enuSymbolType.Option Then
                    oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, .Symbol, "SYM")

                ElseIf Not (.OptionContract Is Nothing) Then
                    oDataRow("Symbol") = VTUtility100.modOptionsUtils.OptionContractDescriptionShort(.OptionContract.Symbol, False)

                Else
                    oDataRow("Symbol") = "UKN OPT"

                End If

                oDataRow("Quantity") = .Quantity
                oDataRow("OrderAction") = .OrderAction
                oDataRow("OrderType") = .OrderType
                oDataRow("LimitPrice") = .LimitPrice
                oDataRow("StopPrice") = .StopPrice
                oDataRow("ExecutedPrice") = .ExecutionPrice

            End With

            mdtExecutedOrders.Rows.Add(oDataRow)

        Next oOrder

    End Sub
    ''' <summary>
    ''' The table is cleared even when the manager is Nothing, so the grid then shows no open
    ''' positions.
    ''' </summary>
    Private Sub LoadOpenPositions(ByVal oPositionManager As DravoNo.IPositionManager)
        mdtOpenPositions.Clear()

        If Not (oPositionManager Is Nothing) Then
            Dim oPosition As DravoNo.IPosition

            For Each oPosition In oPositionManager.Positions
                ' Any nonzero aggregate quantity counts as open, so both long (positive) and short
                ' (negative) positions are listed, while flat positions are skipped.
                If oPosition.AggregateQuantity <> 0 Then

                    Dim oDataRow As DataRow

                    oDataRow = mdtOpenPositions.NewRow

                    With oPosition
                        If .SymbolType <> DravoNo.enuSymbolType.Option Then
                            oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, .Symbol, "SYM")

                        ElseIf Not (.OptionContract Is Nothing) Then
                            oDataRow("Symbol") = VTUtility100.modOptionsUtils.OptionContractDescriptionShort(.OptionContract.Symbol, False)

                        Else
                            oDataRow("Symbol") = "UKN OPT"

                        End If

                        oDataRow("SymbolType") = .SymbolType
                        oDataRow("EntryDate") = .EntryDate
                        oDataRow("EntryPrice") = .EntryPrice
                        oDataRow("Quantity") = .AggregateQuantity
                        ' The P/L is rounded to a 0.01 step before storage. FetchCellStyle rounds
                        ' again to two decimals before choosing a color.
                        oDataRow("CurrentPL") = EvveRen.COrderUtils.RoundPrice(.CurrentPL, 0.01)

                    End With

                    mdtOpenPositions.Rows.Add(oDataRow)
                End If
            Next oPosition
        End If

    End Sub
    ''' <summary>
    ''' Clears the closed-position rows and refills them from the list, keeping only entries that
    ''' look fully closed.
    ''' </summary>
    Private Sub LoadClosedPositions(ByVal listClosedPositions As List(Of DravoNo.IPosition))
        Dim oPosition As DravoNo.IPosition

        mdtClosedPositions.Clear()

        For Each oPosition In listClosedPositions
            ' A position qualifies only if it is flat, has at least one transaction and has a
            ' positive exit price. For example, a flat position with zero transactions or a zero
            ' exit price is left out.
            If oPosition.AggregateQuantity = 0 AndAlso oPosition.NumTransactions > 0 AndAlso oPosition.ExitPrice > 0 Then
                Dim oDataRow As DataRow

                oDataRow = mdtClosedPositions.NewRow

                With oPosition
                    If .SymbolType <> DravoNo.enuSymbolType.Option Then
                        oDataRow("Symbol") = TIIf(goGlobals.Mode <> DravoNo.enuMode.CREATORMODE, .Symbol, "SYM")

                    ElseIf Not (.OptionContract Is Nothing) Then
                        oDataRow("Symbol") = VTUtility100.modOptionsUtils.OptionContractDescriptionShort(.OptionContract.Symbol, False)

                    Else
                        oDataRow("Symbol") = "UKN OPT"

                    End If

                    oDataRow("ExitDate") = .ExitDate
                    oDataRow("EntryPrice") = .EntryPrice
                    oDataRow("ExitPrice") = .ExitPrice
                    ' The realized P/L is rounded to a 0.01 step, matching the treatment of
                    ' CurrentPL for open positions.
                    oDataRow("RealizedPL") = EvveRen.COrderUtils.RoundPrice(.RealizedPL, 0.01)
                End With

                mdtClosedPositions.Rows.Add(oDataRow)
            End If
        Next oPosition
    End Sub

End Class
