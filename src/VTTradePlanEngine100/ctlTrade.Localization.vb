' Fills the trade control's captions and tooltips with localized text by overriding the base
' control's translation step.
Partial Public Class ctlTrade
    Inherits DravoNo.ctlBase
#Region " Layout Variables "
#End Region

#Region " Layout Events "
#End Region

#Region " Initialization "
#Region " Localization "
    ''' <summary>
    ''' Each English source string goes through TL; an ampersand in Cancel and Submit marks the
    ''' button's access key.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.fraCondition.Text = DravoNo.modLocalize.TL("Condition")
        Me.lblAccount.Text = DravoNo.modLocalize.TL("Account:")
        Me.chkBrokerStop.Text = DravoNo.modLocalize.TL("Broker Stop")
        Me.lblLinkVirtualsInfo.Text = DravoNo.modLocalize.TL("about virtual conditions")
        Me.cmdCancel.Text = DravoNo.modLocalize.TL("&Cancel")
        Me.cmdSubmit.Text = DravoNo.modLocalize.TL("Su&bmit")
        ' Tooltips are set through ttMain, so the two combo boxes get help text without a caption.
        Me.ttMain.SetToolTip(Me.cmbAccounts, DravoNo.modLocalize.TL("Select the account for orders to be placed under."))
        Me.ttMain.SetToolTip(Me.cmbStops, DravoNo.modLocalize.TL("Select the condition here."))
        Me.ttMain.SetToolTip(Me.chkBrokerStop, DravoNo.modLocalize.TL("Check this to add a stop or limit order based on condition's level."))
    End Sub
#End Region
#End Region
End Class
