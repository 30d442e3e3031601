Imports DravoNo

''' <summary>The orders of a trade plan's current step that are about to be submitted, one line each, for the trade confirmation.</summary>
Public Class ctlTradeOrdersConfirm
    Inherits DravoNo.ctlBase

    Friend WithEvents lblTitle As Label
    Friend WithEvents tlpOrders As TableLayoutPanel

    Public Sub New()
        lblTitle = New Label
        tlpOrders = New TableLayoutPanel
        lblTitle.Dock = DockStyle.Top
        lblTitle.Height = 18
        lblTitle.Font = New Font(lblTitle.Font, FontStyle.Bold)
        tlpOrders.Dock = DockStyle.Fill
        tlpOrders.AutoSize = True
        tlpOrders.ColumnCount = 1
        Me.Controls.Add(tlpOrders)
        Me.Controls.Add(lblTitle)
    End Sub

    Public Sub Initialize(ByVal sTitle As String)
        lblTitle.Text = sTitle
    End Sub

    Public ReadOnly Property ActualHeight() As Integer
        Get
            Return lblTitle.Height + tlpOrders.PreferredSize.Height + 4
        End Get
    End Property

    ''' <summary>Shows every order of the step's conditions that is not yet submitted.</summary>
    Public Sub DisplayOrders(ByVal oTradePlan As ITradePlan, ByVal aoPositions() As CPositionInfo, ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal nStep As Integer)
        tlpOrders.SuspendLayout()
        tlpOrders.Controls.Clear()
        tlpOrders.RowStyles.Clear()
        tlpOrders.RowCount = 0
        If oTradePlan IsNot Nothing AndAlso nStep >= 0 AndAlso nStep < oTradePlan.Steps.Count Then
            Dim nRec As Integer = If(oDP Is Nothing, -1, oDP.NumRec - 1)
            For Each oCondition As ITradeCondition In oTradePlan.Steps(nStep).Conditions
                For Each oOrder As ITradePlanOrder In oCondition.Orders()
                    If oOrder.OrderSubmitted Then Continue For
                    Dim lbl As New Label
                    lbl.AutoSize = True
                    ' A line takes the control's width at least, so that the dialog keeps its own.
                    lbl.MinimumSize = New Size(Me.ClientSize.Width - lbl.Margin.Horizontal - tlpOrders.Padding.Horizontal, 0)
                    lbl.Text = oOrder.OrderSummary(oTradePlan.Started, oTradePlan.InitialQuantity, oDP, nRec, False)
                    tlpOrders.RowCount += 1
                    tlpOrders.RowStyles.Add(New RowStyle(SizeType.AutoSize))
                    tlpOrders.Controls.Add(lbl, 0, tlpOrders.RowCount - 1)
                Next
            Next
        End If
        tlpOrders.ResumeLayout()
    End Sub

End Class
