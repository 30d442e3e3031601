Imports DravoNo

''' <summary>
''' One step of a trade plan in the trade panel: each condition of the step with its orders, one
''' line each. A click selects a condition or order (OnSelectionChanged); the context menu adds and
''' deletes conditions and orders, which the trade panel carries out on the plan and then shows
''' here again.
''' </summary>
Public Class ctlTradeConditions
    Inherits DravoNo.ctlBase

    ''' <summary>Which step, condition and order an action is about (-1 for none), as for an order line.</summary>
    Public Class CEventArgs
        Inherits ctlTradeOrders.CEventArgs
        ''' <summary>
        ''' Fixed when the object is built, so every handler of one event reads the same value.
        ''' </summary>
        Private ReadOnly mbSuspendLayout As Boolean

        Public Sub New(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer, ByVal bSuspendLayout As Boolean)
            MyBase.New(nStepIndex, nConditionIndex, nOrderIndex)
            mbSuspendLayout = bSuspendLayout
        End Sub

        ''' <summary>Whether the receiver should leave the layout to the caller (several changes in a row).</summary>
        Public ReadOnly Property SuspendLayout() As Boolean
            Get
                Return mbSuspendLayout
            End Get
        End Property
    End Class

    ''' <summary>An order to add: its action and quantity, an option contract for option legs, and whether it was added on its own (AutoAction).</summary>
    Public Class CAddOrderEventArgs
        Inherits CEventArgs
        Private ReadOnly mnOrderAction As IOrder.enuOrderAction
        Private ReadOnly mdOrderQuantity As Double
        Private ReadOnly moOptionContract As IOption
        Private ReadOnly mbAutoAction As Boolean

        ''' <summary>
        ''' The context menu in this control passes enuNoAction, a quantity of 0, Nothing for the
        ''' contract and False for AutoAction. Other callers can fill in real values.
        ''' </summary>
        Public Sub New(ByVal nStepIndex As Integer, ByVal nConditionIndex As Integer, ByVal nOrderIndex As Integer, ByVal bSuspendLayout As Boolean, _
                       ByVal nOrderAction As IOrder.enuOrderAction, ByVal dOrderQuantity As Double, ByVal oOptionContract As IOption, ByVal bAutoAction As Boolean)
            MyBase.New(nStepIndex, nConditionIndex, nOrderIndex, bSuspendLayout)
            mnOrderAction = nOrderAction
            mdOrderQuantity = dOrderQuantity
            moOptionContract = oOptionContract
            mbAutoAction = bAutoAction
        End Sub

        Public ReadOnly Property OrderAction() As IOrder.enuOrderAction
            Get
                Return mnOrderAction
            End Get
        End Property

        Public ReadOnly Property OrderQuantity() As Double
            Get
                Return mdOrderQuantity
            End Get
        End Property

        Public ReadOnly Property OptionContract() As IOption
            Get
                Return moOptionContract
            End Get
        End Property

        Public ReadOnly Property AutoAction() As Boolean
            Get
                Return mbAutoAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Raised only from a line click. SetSelections and the Add/Delete methods change the highlight
    ''' without raising it, so changes the panel makes itself do not echo back to it.
    ''' </summary>
    Public Event OnSelectionChanged(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As CEventArgs)
    Public Event OnAddCondition(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As CEventArgs)
    Public Event OnDeleteCondition(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As CEventArgs)
    Public Event OnAddOrder(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As CAddOrderEventArgs)
    Public Event OnDeleteOrder(ByVal ctlSender As ctlTradeConditions, ByVal oArgs As CEventArgs)

    Friend WithEvents lblTitle As Label
    Friend WithEvents tlpConditions As TableLayoutPanel
    Private WithEvents mnuContext As ContextMenuStrip

    ''' <summary>
    ''' Stays -1 until a Step assignment or DisplayConditions sets it. Every menu event carries this
    ''' value as the step index.
    ''' </summary>
    Private mnStep As Integer = -1
    Private mnSelectedCondition As Integer = -1
    Private mnSelectedOrder As Integer = -1
    Private mbInactiveMode As Boolean

    ''' <summary>
    ''' lblTitle is added after tlpConditions because WinForms docks controls starting from the end
    ''' of the Controls collection. In the other order the Fill panel would claim the space first
    ''' and cover the title.
    ''' </summary>
    Public Sub New()
        lblTitle = New Label
        tlpConditions = New TableLayoutPanel
        mnuContext = New ContextMenuStrip
        lblTitle.Dock = DockStyle.Top
        lblTitle.Height = 18
        lblTitle.Font = New Font(lblTitle.Font, FontStyle.Bold)
        tlpConditions.Dock = DockStyle.Fill
        tlpConditions.AutoSize = True
        ' Two columns, but AddLine makes every label span both, so each line takes the full width.
        tlpConditions.ColumnCount = 2
        ' The menu is attached to the panel as well as to each label, so right-clicking empty
        ' space below the lines still opens it.
        tlpConditions.ContextMenuStrip = mnuContext
        ' Items are wired by delegate at creation, since the menu items have no WithEvents fields
        ' to hang Handles clauses on.
        mnuContext.Items.Add("Add Condition", Nothing, AddressOf mnuAddCondition_Click)
        mnuContext.Items.Add("Delete Condition", Nothing, AddressOf mnuDeleteCondition_Click)
        mnuContext.Items.Add("Add Order", Nothing, AddressOf mnuAddOrder_Click)
        mnuContext.Items.Add("Delete Order", Nothing, AddressOf mnuDeleteOrder_Click)
        Me.Controls.Add(tlpConditions)
        Me.Controls.Add(lblTitle)
    End Sub

    Public Sub Initialize(ByVal sTitle As String)
        lblTitle.Text = sTitle
    End Sub

    ''' <summary>The step shown (-1 for none).</summary>
    Public Property [Step]() As Integer
        Get
            Return mnStep
        End Get
        Set(ByVal value As Integer)
            ' Setting the step does not redraw the lines. It only changes which step the menu
            ' events and later redisplays use.
            mnStep = value
        End Set
    End Property

    ''' <summary>Whether this step is shown greyed, as one that is not the selected one.</summary>
    Public Property InactiveMode() As Boolean
        Get
            Return mbInactiveMode
        End Get
        Set(ByVal value As Boolean)
            mbInactiveMode = value
            ' Unselected labels pick up this colour only at the next ShowSelection, because that
            ' call sets each label's ForeColor explicitly.
            tlpConditions.ForeColor = If(value, SystemColors.GrayText, SystemColors.ControlText)
        End Set
    End Property

    ''' <summary>The height that shows every line.</summary>
    Public ReadOnly Property ActualHeight() As Integer
        Get
            ' Adds 4 pixels of slack. For example, a title of 18 and a panel preferring 60 give
            ' 82.
            Return lblTitle.Height + tlpConditions.PreferredSize.Height + 4
        End Get
    End Property

    ''' <summary>Shows the conditions and orders of the plan's step nStep.</summary>
    Public Sub DisplayConditions(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, _
                                 ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nStep As Integer)
        ' Stored even when nStep is out of range, so the menu still reports the step asked for
        ' while showing no lines.
        mnStep = nStep
        ' Layout is suspended while the rows are rebuilt, so the table is laid out once at
        ' ResumeLayout rather than after every added label.
        tlpConditions.SuspendLayout()
        tlpConditions.Controls.Clear()
        tlpConditions.RowStyles.Clear()
        tlpConditions.RowCount = 0
        ' A Nothing plan or an out-of-range step leaves the table empty.
        If oTradePlan IsNot Nothing AndAlso nStep >= 0 AndAlso nStep < oTradePlan.Steps.Count Then
            Dim oStep As ITradeStep = oTradePlan.Steps(nStep)
            For nCondition As Integer = 0 To oStep.Conditions.Count - 1
                ' Each condition line is followed by its own order lines. For example, conditions
                ' with 1 and 0 orders give the rows C0, C0/O0, C1.
                AddLine(oStep.Conditions(nCondition).ConditionSummary(), nCondition, -1, True)
                For nOrder As Integer = 0 To oStep.Conditions(nCondition).Orders().Count - 1
                    AddLine(OrderText(oTradePlan, oDP, nStep, nCondition, nOrder), nCondition, nOrder, False)
                Next
            Next
        End If
        tlpConditions.ResumeLayout()
        ' The selected indices survive the rebuild and are reapplied by position. If lines were
        ' added or removed, the highlight lands on whatever now has those indices.
        ShowSelection()
    End Sub

    Private Function OrderText(ByVal oTradePlan As ITradePlan, ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer) As String
        ' Order summaries are given the last record index, or -1 when there is no data provider.
        Dim nRec As Integer = If(oDP Is Nothing, -1, oDP.NumRec - 1)
        Return oTradePlan.Steps(nStep).Conditions(nCondition).Orders()(nOrder).OrderSummary(oTradePlan.Started, oTradePlan.InitialQuantity, oDP, nRec, False)
    End Function

    Private Sub AddLine(ByVal sText As String, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal bCondition As Boolean)
        Dim lbl As New Label
        lbl.AutoSize = True
        ' Four leading spaces indent order lines under their condition.
        lbl.Text = If(bCondition, sText, "    " & sText)
        ' Line_Click and ShowSelection read this pair back. A condition line carries -1 as its
        ' order.
        lbl.Tag = New Integer() {nCondition, nOrder}
        ' Each label needs the menu too, because the labels cover the panel and would otherwise
        ' swallow the right-click.
        lbl.ContextMenuStrip = mnuContext
        AddHandler lbl.Click, AddressOf Line_Click
        ' RowCount is raised before the add, so the new label goes into row RowCount - 1, the row
        ' just created.
        tlpConditions.RowCount += 1
        tlpConditions.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        tlpConditions.Controls.Add(lbl, 0, tlpConditions.RowCount - 1)
        tlpConditions.SetColumnSpan(lbl, 2)
    End Sub

    Private Sub Line_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim anIndex() As Integer = CType(CType(sender, Label).Tag, Integer())
        SetSelections(anIndex(0), anIndex(1))
        ' A click is a single change, so SuspendLayout is False.
        RaiseEvent OnSelectionChanged(Me, New CEventArgs(mnStep, mnSelectedCondition, mnSelectedOrder, False))
    End Sub

    Private Sub ShowSelection()
        For Each lbl As Control In tlpConditions.Controls
            Dim anIndex() As Integer = CType(lbl.Tag, Integer())
            ' Both indices must match. Selection (1, -1) highlights condition 1's own line, while
            ' (1, 0) highlights its first order and leaves the condition line plain.
            Dim bSelected As Boolean = anIndex(0) = mnSelectedCondition AndAlso anIndex(1) = mnSelectedOrder
            lbl.BackColor = If(bSelected, SystemColors.Highlight, Color.Transparent)
            lbl.ForeColor = If(bSelected, SystemColors.HighlightText, tlpConditions.ForeColor)
        Next
    End Sub

    ''' <summary>
    ''' Used by the panel to keep several steps in line. It redraws the highlight but raises no
    ''' event.
    ''' </summary>
    Public Sub SetSelections(ByVal nCondition As Integer, ByVal nOrder As Integer)
        mnSelectedCondition = nCondition
        mnSelectedOrder = nOrder
        ShowSelection()
    End Sub

    Public Sub GetSelections(ByRef nStep As Integer, ByRef nCondition As Integer, ByRef nOrder As Integer)
        nStep = mnStep
        nCondition = mnSelectedCondition
        nOrder = mnSelectedOrder
    End Sub

    Public Sub ResetSelections()
        SetSelections(-1, -1)
    End Sub

    ' The trade panel changes the plan and then has the step shown again.

    Public Sub AddCondition(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nCondition As Integer)
        ' Redraws the current step, then selects the new condition with no order selected.
        DisplayConditions(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep)
        SetSelections(nCondition, -1)
    End Sub

    Public Sub DeleteCondition(ByVal oTradePlan As ITradePlan, ByVal nCondition As Integer)
        ' Only the plan matters here. A Nothing data provider makes the order summaries use record
        ' index -1.
        DisplayConditions(oTradePlan, Nothing, Nothing, Nothing, Nothing, mnStep)
        ResetSelections()
    End Sub

    ''' <summary>
    ''' The selection is left unchanged, so the same condition stays highlighted after the redraw.
    ''' </summary>
    Public Sub UpdateCondition(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nCondition As Integer)
        DisplayConditions(oTradePlan, aoPositions, Nothing, oDP, oIndicatorLib, mnStep)
    End Sub

    Public Sub AddOrder(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nCondition As Integer, ByVal nOrder As Integer)
        DisplayConditions(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep)
        ' Selects the added order, so the next Delete Order acts on it.
        SetSelections(nCondition, nOrder)
    End Sub

    Public Sub UpdateOrder(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nCondition As Integer, ByVal nOrder As Integer)
        DisplayConditions(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep)
    End Sub

    Public Sub DeleteOrder(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nCondition As Integer, ByVal nOrder As Integer)
        DisplayConditions(oTradePlan, aoPositions, oSymbol, oDP, oIndicatorLib, mnStep)
        ' The deleted order's index may now belong to another order or none. Selecting only the
        ' condition avoids pointing at the wrong line.
        SetSelections(nCondition, -1)
    End Sub

    Private Sub mnuAddCondition_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Allowed with nothing selected, in which case the condition index is -1.
        RaiseEvent OnAddCondition(Me, New CEventArgs(mnStep, mnSelectedCondition, -1, False))
    End Sub

    Private Sub mnuDeleteCondition_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The guard keeps a delete request from carrying -1 as its condition.
        If mnSelectedCondition >= 0 Then RaiseEvent OnDeleteCondition(Me, New CEventArgs(mnStep, mnSelectedCondition, -1, False))
    End Sub

    Private Sub mnuAddOrder_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Needs a selected condition to add the order to. The order index is -1 because the order
        ' does not exist yet.
        If mnSelectedCondition >= 0 Then RaiseEvent OnAddOrder(Me, New CAddOrderEventArgs(mnStep, mnSelectedCondition, -1, False, IOrder.enuOrderAction.enuNoAction, 0, Nothing, False))
    End Sub

    Private Sub mnuDeleteOrder_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The condition index comes along because an order index counts only within its own
        ' condition.
        If mnSelectedOrder >= 0 Then RaiseEvent OnDeleteOrder(Me, New CEventArgs(mnStep, mnSelectedCondition, mnSelectedOrder, False))
    End Sub

End Class
