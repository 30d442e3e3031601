Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>The plan editor's order panel (ctlOrder).</summary>
Public Class OrderControlTests

    ''' <summary>A plan of a step for each order class given, each buying but the last, which sells; each step leads to the next.</summary>
    Private Shared Function Plan(ByVal ParamArray aeClasses() As IOrder.enuOrderClass) As ITradePlan
        Dim oPlan As ITradePlan = New CTradePlan
        oPlan.TemplateTarget = ITradePlanTemplate.enuTemplateTarget.Symbol
        oPlan.SymbolType = enuSymbolType.enuSymbolTypeStock
        oPlan.InitialQuantity = 100
        For nStep As Integer = 0 To aeClasses.Length - 1
            Dim oStep As ITradeStep = New CTradeStep
            Dim oCondition As ITradeCondition = New CTradeCondition
            Dim oOrder As ITradePlanOrder = New CTradePlanOrder
            oCondition.NextStep = If(nStep < aeClasses.Length - 1, nStep + 1, 0)
            oOrder.OrderClass = aeClasses(nStep)
            oOrder.OrderAction = If(nStep = aeClasses.Length - 1, IOrder.enuOrderAction.enuSell, IOrder.enuOrderAction.enuBuy)
            oOrder.QuantityPercent = 100
            oCondition.Orders.Add(oOrder)
            oStep.Conditions.Add(oCondition)
            oPlan.AddTradeStep(oStep)
        Next
        oPlan.IdentifyLegs()
        Return oPlan
    End Function

    <Fact>
    Public Sub AnOrderKeepsItsLegWhenShownAgainAndItsEditsAreKept()
        ' the user puts step 2's sale in leg A, the option step 1 bought: the panel shows it there
        Dim oPlan As ITradePlan = Plan(IOrder.enuOrderClass.ocOption, IOrder.enuOrderClass.SingleLegOrder)
        Dim oOrder As ITradePlanOrder = oPlan.Steps(1).Conditions(0).Orders(0)
        Using ctl As New ctlOrder
            ctl.Initialize(oPlan, EvveRen.COrderUtils.GetBaseOrderSupport(), 0, IOrder.enuOrderClass.NonManagement, 100, Nothing)
            ctl.SetValues(1, oOrder)
            ctl.cmbOrderClasses.SelectedItem = "Leg A"
            ctl.GetValues(1, 0, oOrder)
            Assert.Equal("Leg A", ctl.cmbOrderClasses.Text)
        End Using

        ' step 3's sale of the option step 2 bought (leg B) is halved
        oPlan = Plan(IOrder.enuOrderClass.SingleLegOrder, IOrder.enuOrderClass.ocOption, IOrder.enuOrderClass.ocOption)
        oOrder = oPlan.Steps(2).Conditions(0).Orders(0)
        Using ctl As New ctlOrder
            ctl.Initialize(oPlan, EvveRen.COrderUtils.GetBaseOrderSupport(), 0, IOrder.enuOrderClass.NonManagement, 100, Nothing)
            ctl.SetValues(2, oOrder)
            ctl.txtQuantity.Text = "50"
            ctl.GetValues(2, 0, oOrder)
            Assert.Equal(50.0F, oOrder.QuantityPercent)
        End Using
    End Sub

End Class
