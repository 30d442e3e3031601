Imports DravoNo

''' <summary>What the Trade Manager does with the plans its Option Finder tab raises.</summary>
Partial Class frmTradeManager

    ''' <summary>The option finder's plan becomes the session's plan (in its account), shown as a changed plan is.</summary>
    Private Sub TakeOptionPlan(ByVal oTradePlan As ITradePlan, ByVal bCopyLong As Boolean)
        If moTradePlan IsNot Nothing Then
            oTradePlan.AccountName = moTradePlan.AccountName
            oTradePlan.TPExchange = moTradePlan.TPExchange
        End If
        UpdateTradePlan(oTradePlan, bCopyLong, False, False)
        txtQuantity.Text = Math.Abs(oTradePlan.InitialQuantity).ToString()
    End Sub

    ''' <summary>Trade in the option finder: its plan is submitted as the Submit button does.</summary>
    Private Sub ctlOptionFinder_OnTrade(ByVal oTradePlan As ITradePlan, ByVal bCopyLong As Boolean) Handles ctlOptionFinder.OnTrade
        TakeOptionPlan(oTradePlan, bCopyLong)
        cmdSubmit_Click(cmdSubmit, EventArgs.Empty)
    End Sub

    ''' <summary>Trade Plan in the option finder: its plan is shown on the Trade Plan tab to be looked over and submitted.</summary>
    Private Sub ctlOptionFinder_OnTradePlan(ByVal oTradePlan As ITradePlan, ByVal bCopyLong As Boolean) Handles ctlOptionFinder.OnTradePlan
        TakeOptionPlan(oTradePlan, bCopyLong)
        tabManager.SelectedTab = tabTradePlan
    End Sub

    ''' <summary>Cancel in the option finder ends the session as the window's Close does.</summary>
    Private Sub ctlOptionFinder_OnCancel() Handles ctlOptionFinder.OnCancel
        RaiseEvent OnSessionClosed()
    End Sub

End Class
