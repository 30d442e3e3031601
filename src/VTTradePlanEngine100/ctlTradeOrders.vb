Imports DravoNo

''' <summary>
''' The orders of one condition of a trade plan in the trade panel, one line each. A click selects
''' an order (OnSelectionChanged); the context menu asks to add or delete one.
''' </summary>
Public Class ctlTradeOrders
    Inherits DravoNo.ctlBase

    ''' <summary>Which step, condition and order an action is about (-1 for none).</summary>
    Public Class CEventArgs
        Inherits EventArgs
        Private mnStepIndex As Integer
        Private mnConditionIndex As Integer
        Private mnOrderIndex As Integer

        ''' <summary>
        ''' The control itself builds these from its stored step and condition. An add request
        ''' passes -1 as the order index because the new order has no position yet.
        ''' </summary>
        Public Sub New(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer)
            mnStepIndex = nStepIndex
            mnConditionIndex = nConditionIndex
            mnOrderIndex = nOrderIndex
        End Sub

        Public Property StepIndex() As Integer
            Get
                Return mnStepIndex
            End Get
            Set(ByVal value As Integer)
                mnStepIndex = value
            End Set
        End Property

        Public Property ConditionIndex() As Integer
            Get
                Return mnConditionIndex
            End Get
            Set(ByVal value As Integer)
                mnConditionIndex = value
            End Set
        End Property

        Public Property OrderIndex() As Integer
            Get
                Return mnOrderIndex
            End Get
            Set(ByVal value As Integer)
                mnOrderIndex = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' OnAddOrder is raised only while a condition is shown, and OnDeleteOrder only while a line is
    ''' selected. Handlers are expected to change the plan and then call AddOrder or DeleteOrder to
    ''' redraw.
    ''' </summary>
    Public Event OnSelectionChanged(ByVal ctlSender As ctlTradeOrders, ByVal oArgs As CEventArgs)
    Public Event OnAddOrder(ByVal ctlSender As ctlTradeOrders, ByVal oArgs As CEventArgs)
    Public Event OnDeleteOrder(ByVal ctlSender As ctlTradeOrders, ByVal oArgs As CEventArgs)

    Friend WithEvents lblTitle As Label
    Friend WithEvents tlpOrders As TableLayoutPanel
    Private WithEvents mnuContext As ContextMenuStrip

    ''' <summary>
    ''' -1 means nothing is shown or selected. mnSelectedOrder survives DisplayOrders so a redraw
    ''' keeps the highlighted line; only DeleteOrder and NoOrders reset it.
    ''' </summary>
    Private mnStep As Integer = -1
    Private mnCondition As Integer = -1
    Private mnSelectedOrder As Integer = -1

    Public Sub New()
        lblTitle = New Label
        tlpOrders = New TableLayoutPanel
        mnuContext = New ContextMenuStrip
        lblTitle.Dock = DockStyle.Top
        lblTitle.Height = 18
        lblTitle.Font = New Font(lblTitle.Font, FontStyle.Bold)
        tlpOrders.Dock = DockStyle.Fill
        tlpOrders.AutoSize = True
        tlpOrders.ColumnCount = 1
        ' The menu is set on the panel here and on each line label later, so a right click on
        ' empty space or on a line opens it.
        tlpOrders.ContextMenuStrip = mnuContext
        mnuContext.Items.Add("Add Order", Nothing, AddressOf mnuAddOrder_Click)
        mnuContext.Items.Add("Delete Order", Nothing, AddressOf mnuDeleteOrder_Click)
        ' The title is added last, so it is docked first and takes the top strip. The Fill panel
        ' then gets the space left below it; swapping the two Add calls changes that layout.
        Me.Controls.Add(tlpOrders)
        Me.Controls.Add(lblTitle)
    End Sub

    Public Sub Initialize(ByVal sTitle As String)
        lblTitle.Text = sTitle
    End Sub

    Public ReadOnly Property [Step]() As Integer
        Get
            Return mnStep
        End Get
    End Property

    Public ReadOnly Property Condition() As Integer
        Get
            Return mnCondition
        End Get
    End Property

    Public ReadOnly Property ActualHeight() As Integer
        Get
            ' For example, an 18-pixel title and a panel preferring 60 pixels give 82.
            Return lblTitle.Height + tlpOrders.PreferredSize.Height + 4
        End Get
    End Property

    ''' <summary>Shows the orders of condition nCondition of step nStep.</summary>
    Public Sub DisplayOrders(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, _
                             ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nStep As Integer, ByVal nCondition As Integer)
        ' The indices are stored even when out of range, so AddOrder, UpdateOrder and DeleteOrder
        ' later redraw the same condition.
        mnStep = nStep
        mnCondition = nCondition
        tlpOrders.SuspendLayout()
        tlpOrders.Controls.Clear()
        tlpOrders.RowStyles.Clear()
        tlpOrders.RowCount = 0
        ' A missing plan or an out-of-range index leaves the panel empty instead of failing.
        If oTradePlan IsNot Nothing AndAlso nStep >= 0 AndAlso nStep < oTradePlan.Steps.Count AndAlso _
           nCondition >= 0 AndAlso nCondition < oTradePlan.Steps(nStep).Conditions.Count Then
            Dim colOrders As List(Of ITradePlanOrder) = oTradePlan.Steps(nStep).Conditions(nCondition).Orders()
            ' nRec is the last record of the data provider, or -1 without one. For example, NumRec
            ' 250 gives 249.
            Dim nRec As Integer = If(oDP Is Nothing, -1, oDP.NumRec - 1)
            For nOrder As Integer = 0 To colOrders.Count - 1
                Dim lbl As New Label
                lbl.AutoSize = True
                lbl.Text = colOrders(nOrder).OrderSummary(oTradePlan.Started, oTradePlan.InitialQuantity, oDP, nRec, False)
                ' The Tag holds the order's position in the condition's list, and Line_Click and
                ' SetSelection read it back with CInt.
                lbl.Tag = nOrder
                lbl.ContextMenuStrip = mnuContext
                AddHandler lbl.Click, AddressOf Line_Click
                ' Each order gets a new last row, so three orders go into rows 0, 1 and 2.
                tlpOrders.RowCount += 1
                tlpOrders.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                tlpOrders.Controls.Add(lbl, 0, tlpOrders.RowCount - 1)
            Next
        End If
        tlpOrders.ResumeLayout()
        ' This reapplies the stored selection to the new labels. If that index is now past the
        ' last order, no line is highlighted but the stored value stays.
        SetSelection(mnSelectedOrder)
    End Sub

    ''' <summary>Shows that no condition is selected.</summary>
    Public Sub NoOrders()
        ' With all three at -1, the menu's add and delete requests are ignored until DisplayOrders
        ' runs again.
        mnStep = -1
        mnCondition = -1
        mnSelectedOrder = -1
        tlpOrders.Controls.Clear()
        tlpOrders.RowCount = 0
    End Sub

    Public Sub AddOrder(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nOrder As Integer)
        ' The selection that DisplayOrders restores is then replaced by nOrder, so the new order
        ' shows as selected.
        DisplayOrders(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep, mnCondition)
        SetSelection(nOrder)
    End Sub

    Public Sub UpdateOrder(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nOrder As Integer)
        DisplayOrders(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep, mnCondition)
    End Sub

    Public Sub DeleteOrder(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nOrder As Integer)
        ' The selection is cleared first because the remaining orders shift up one position after
        ' a delete.
        mnSelectedOrder = -1
        DisplayOrders(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep, mnCondition)
    End Sub

    Public Sub SetSelection(ByVal nOrder As Integer)
        mnSelectedOrder = nOrder
        For Each lbl As Control In tlpOrders.Controls
            ' An nOrder of -1 matches no Tag, so every line loses its highlight.
            Dim bSelected As Boolean = CInt(lbl.Tag) = nOrder
            lbl.BackColor = If(bSelected, SystemColors.Highlight, Color.Transparent)
            lbl.ForeColor = If(bSelected, SystemColors.HighlightText, SystemColors.ControlText)
        Next
    End Sub

    Private Sub Line_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The selection is set before raising the event, so the arguments carry the clicked line's
        ' index.
        SetSelection(CInt(CType(sender, Label).Tag))
        RaiseEvent OnSelectionChanged(Me, New CEventArgs(mnStep, mnCondition, mnSelectedOrder))
    End Sub

    Private Sub mnuAddOrder_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mnCondition >= 0 Then RaiseEvent OnAddOrder(Me, New CEventArgs(mnStep, mnCondition, -1))
    End Sub

    Private Sub mnuDeleteOrder_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mnSelectedOrder >= 0 Then RaiseEvent OnDeleteOrder(Me, New CEventArgs(mnStep, mnCondition, mnSelectedOrder))
    End Sub

End Class
