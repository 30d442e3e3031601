Imports DravoNo
Imports VTUtility100

''' <summary>
''' The trade calculator: how much to trade by an allocation method (a fixed trade size, a fixed
''' amount of money, or a percent of the account's equity), the quantity it gives at the symbol's
''' last price, and the ratio between a spread's legs. Set Default keeps the chosen method as the
''' profile's default (written at Terminate). The percent of equity can also be dragged on the
''' allocation adjuster.
''' </summary>
Friend Class ctlAllocation
    Inherits DravoNo.ctlBase

    Friend WithEvents fraVTMethods As GroupBox
    Friend WithEvents optFixedTradeSize As RadioButton
    Friend WithEvents optFixedAmount As RadioButton
    Friend WithEvents optPercentOfEquity As RadioButton
    Friend WithEvents txtFixedTradeSize As TextBox
    Friend WithEvents txtFixedAmount As TextBox
    Friend WithEvents txtPercentOfEquity As TextBox
    Friend WithEvents lblQuantity As Label
    Friend WithEvents lblSpreadRatio As Label
    Friend WithEvents txtSpreadRatio As TextBox
    Friend WithEvents cmdVTSetDefault As Button
    Friend WithEvents lblDefaultMethod As Label
    Friend WithEvents ctlAdjuster As ctlAllocationAdjuster

    Private moDP As CNSDPBase
    Private moTradePlan As ITradePlan
    Private moTradeSize As CTradeSize
    ''' <summary>
    ''' Holds the settings given to Initialize. CurrentParams starts each read from a copy of it and
    ''' then overwrites the method and all three amounts from the controls, so what was loaded
    ''' survives only where the controls still show it.
    ''' </summary>
    Private mtParams As CTradeSize.TypeTradeSizeParameters
    Private mbOption As Boolean
    ''' <summary>
    ''' Only SetDefaultAllocation sets this, and it is never cleared. Terminate writes the profile
    ''' only while it is True.
    ''' </summary>
    Private mbSetDefault As Boolean

    Public Sub New()
        fraVTMethods = New GroupBox
        optFixedTradeSize = New RadioButton : optFixedAmount = New RadioButton : optPercentOfEquity = New RadioButton
        txtFixedTradeSize = New TextBox : txtFixedAmount = New TextBox : txtPercentOfEquity = New TextBox
        lblQuantity = New Label : lblSpreadRatio = New Label : txtSpreadRatio = New TextBox
        cmdVTSetDefault = New Button : lblDefaultMethod = New Label
        ctlAdjuster = New ctlAllocationAdjuster
        fraVTMethods.SetBounds(4, 4, 320, 150)
        optFixedTradeSize.SetBounds(8, 20, 150, 20) : txtFixedTradeSize.SetBounds(170, 20, 100, 20)
        optFixedAmount.SetBounds(8, 46, 150, 20) : txtFixedAmount.SetBounds(170, 46, 100, 20)
        optPercentOfEquity.SetBounds(8, 72, 150, 20) : txtPercentOfEquity.SetBounds(170, 72, 100, 20)
        ' The adjuster sits inside the group box, to the right of the three text boxes.
        ctlAdjuster.SetBounds(284, 16, 28, 126)
        fraVTMethods.Controls.AddRange(New Control() {optFixedTradeSize, txtFixedTradeSize, optFixedAmount, txtFixedAmount, optPercentOfEquity, txtPercentOfEquity, ctlAdjuster})
        lblQuantity.SetBounds(4, 160, 300, 18)
        lblSpreadRatio.SetBounds(4, 184, 90, 18) : txtSpreadRatio.SetBounds(100, 182, 60, 20)
        cmdVTSetDefault.SetBounds(4, 210, 100, 24)
        lblDefaultMethod.SetBounds(110, 214, 200, 18)
        Me.Controls.AddRange(New Control() {fraVTMethods, lblQuantity, lblSpreadRatio, txtSpreadRatio, cmdVTSetDefault, lblDefaultMethod})
        Me.Size = New Size(330, 240)
    End Sub

    Protected Overrides Sub TranslateForm()
        fraVTMethods.Text = TL("Allocation")
        optFixedTradeSize.Text = TL("Fixed trade size")
        optFixedAmount.Text = TL("Fixed amount")
        optPercentOfEquity.Text = TL("Percent of equity")
        lblSpreadRatio.Text = TL("Spread ratio")
        cmdVTSetDefault.Text = TL("Set Default")
    End Sub

    ''' <summary>
    ''' Fields are stored before any text or check changes. Those changes fire Values_Changed, and
    ''' each call computes a quantity from partly filled controls. The final ShowQuantity gives the
    ''' value that stands.
    ''' </summary>
    Public Sub Initialize(ByVal oDP As CNSDPBase, ByVal oTradePlan As ITradePlan, ByVal oTradeSize As CTradeSize, ByVal tParams As CTradeSize.TypeTradeSizeParameters, _
                          ByVal fSpreadRatio As Single, ByVal oBrokerageIni As CIni, ByVal bOptionCalculator As Boolean)
        moDP = oDP
        moTradePlan = oTradePlan
        moTradeSize = oTradeSize
        mtParams = tParams
        mbOption = bOptionCalculator
        txtFixedTradeSize.Text = tParams.dFixedTradeSize.ToString()
        txtFixedAmount.Text = tParams.dFixedAmount.ToString()
        txtPercentOfEquity.Text = tParams.dPercentOfEQuity.ToString()
        ctlAdjuster.Initialize(CSng(tParams.dPercentOfEQuity), 0)
        ' An empty or unknown method selects fixed trade size here. CurrentParams then writes that
        ' method back, so such a profile is computed as a fixed trade size rather than giving 0.
        Select Case If(tParams.sVTSelectedMethod, String.Empty).ToUpper
            Case CTradeSize.METHOD_FIXED_AMOUNT.ToUpper : optFixedAmount.Checked = True
            Case CTradeSize.METHOD_PERCENT_OF_EQUITY.ToUpper : optPercentOfEquity.Checked = True
            Case Else : optFixedTradeSize.Checked = True
        End Select
        ' Shows the method string as stored, untranslated, the same way SetDefaultAllocation shows
        ' it.
        lblDefaultMethod.Text = tParams.sVTSelectedMethod
        txtSpreadRatio.Text = fSpreadRatio.ToString()
        ' Only the box is hidden. GetValues still reads it, so an option calculator returns the
        ' ratio it was given, or 1.
        lblSpreadRatio.Visible = Not bOptionCalculator
        txtSpreadRatio.Visible = Not bOptionCalculator
        ShowQuantity()
    End Sub

    ''' <summary>
    ''' Recomputes the quantity for the new series. The price used comes from the CTradeSize built
    ''' for it, and the series here only decides whether any quantity is shown.
    ''' </summary>
    Public WriteOnly Property DP() As CNSDPBase
        Set(ByVal value As CNSDPBase)
            moDP = value
            ShowQuantity()
        End Set
    End Property

    Private Function CurrentParams() As CTradeSize.TypeTradeSizeParameters
        Dim tParams As CTradeSize.TypeTradeSizeParameters = mtParams
        If optFixedAmount.Checked Then
            tParams.sVTSelectedMethod = CTradeSize.METHOD_FIXED_AMOUNT
        ElseIf optPercentOfEquity.Checked Then
            tParams.sVTSelectedMethod = CTradeSize.METHOD_PERCENT_OF_EQUITY
        Else
            tParams.sVTSelectedMethod = CTradeSize.METHOD_FIXED_TRADE_SIZE
        End If
        ' If the text does not parse, TryParse sets the field to 0 rather than keeping the loaded
        ' value. For the chosen method that gives quantity 0: the fixed size is 0, or the amount
        ' is 0 and no division is made.
        Double.TryParse(txtFixedTradeSize.Text, tParams.dFixedTradeSize)
        Double.TryParse(txtFixedAmount.Text, tParams.dFixedAmount)
        Double.TryParse(txtPercentOfEquity.Text, tParams.dPercentOfEQuity)
        Return tParams
    End Function

    ''' <summary>
    ''' The quantity is always rounded down to whole units. For example, a fixed amount of 10000 at
    ''' a stock price of 30 gives 333.33, shown as 333. Percent 5 with equity 100000 at price 50
    ''' gives 5000 / 50 = 100.
    ''' </summary>
    Private Function Quantity() As Single
        If moTradeSize Is Nothing OrElse moDP Is Nothing Then Return 0
        Return CSng(moTradeSize.VTGetMethodQuantity(moDP, CurrentParams(), True))
    End Function

    Private Sub ShowQuantity()
        lblQuantity.Text = TL("Quantity: %1", Quantity())
    End Sub

    ''' <summary>
    ''' Switching method fires CheckedChanged for both the old and the new radio button, so the
    ''' quantity is computed twice. The last result matches the new choice.
    ''' </summary>
    Private Sub Values_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles optFixedTradeSize.CheckedChanged, optFixedAmount.CheckedChanged, optPercentOfEquity.CheckedChanged, _
        txtFixedTradeSize.TextChanged, txtFixedAmount.TextChanged, txtPercentOfEquity.TextChanged
        ShowQuantity()
    End Sub

    ''' <summary>The percent of equity dragged on the adjuster is the one allocated.</summary>
    Private Sub ctlAdjuster_OnAllocationChanged(ByVal fCurrentAllocation As Single) Handles ctlAdjuster.OnAllocationChanged
        ' The dragged value is rounded to one decimal, so 7.46 becomes 7.5. Both assignments fire
        ' Values_Changed, and the quantity then uses the percent method.
        txtPercentOfEquity.Text = Math.Round(fCurrentAllocation, 1).ToString()
        optPercentOfEquity.Checked = True
    End Sub

    Public Sub GetValues(ByRef fQuantity As Single, ByRef fSpreadRatio As Single)
        fQuantity = Quantity()
        ' A ratio that does not parse, or is 0 or below, becomes 1. For example, "0" and "abc"
        ' both give 1.
        If Not Single.TryParse(txtSpreadRatio.Text, fSpreadRatio) OrElse fSpreadRatio <= 0 Then fSpreadRatio = 1
    End Sub

    ''' <summary>Marks the chosen method and amounts to be kept as the profile's default allocation.</summary>
    Public Sub SetDefaultAllocation()
        ' Nothing is saved yet. The label just shows the method that Terminate will write.
        mbSetDefault = True
        lblDefaultMethod.Text = CurrentParams().sVTSelectedMethod
    End Sub

    Private Sub cmdVTSetDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdVTSetDefault.Click
        SetDefaultAllocation()
    End Sub

    ''' <summary>Writes the default allocation (when it was set) to the profile's settings.</summary>
    Public Sub Terminate(ByVal oBrokerageIni As CIni, ByVal oProfileIni As CIni)
        ' oBrokerageIni is not used here.
        If Not mbSetDefault OrElse oProfileIni Is Nothing Then Exit Sub
        Dim tParams As CTradeSize.TypeTradeSizeParameters = CurrentParams()
        ' Option and stock calculators keep their defaults in separate sections. LoadParameters
        ' reads either one when given that section name.
        Dim sSection As String = If(mbOption, "OptionAllocationControl", "AllocationControl")
        oProfileIni.SaveData(sSection, "Method", tParams.sVTSelectedMethod)
        ' The keys match the ones LoadParameters reads, including the literal "PercentOfEquity",
        ' so a saved default loads back unchanged.
        oProfileIni.SaveData(sSection, CTradeSize.METHOD_FIXED_TRADE_SIZE, tParams.dFixedTradeSize)
        oProfileIni.SaveData(sSection, CTradeSize.METHOD_FIXED_AMOUNT, tParams.dFixedAmount)
        oProfileIni.SaveData(sSection, "PercentOfEquity", tParams.dPercentOfEQuity)
    End Sub

End Class
