Imports DravoNo
Imports VTUtility100

''' <summary>
''' How many shares or contracts a trade takes. The profile's allocation settings (LoadParameters)
''' name a method: a fixed trade size, a fixed amount of money, or a percent of the account's
''' equity; the amount is turned into a quantity at the symbol's price on the given date. The
''' account's equity comes from the broker's order support (UpdateAccount).
''' </summary>
Public Class CTradeSize

    ''' <summary>The allocation settings of a profile section.</summary>
    Public Structure TypeTradeSizeParameters
        Dim sVTSelectedMethod As String
        Dim dFixedTradeSize As Double
        Dim dFixedAmount As Double
        Dim dPercentOfEQuity As Double
    End Structure

    Public Const METHOD_FIXED_TRADE_SIZE As String = "FixedTradeSize"
    Public Const METHOD_FIXED_AMOUNT As String = "FixedAmount"
    Public Const METHOD_PERCENT_OF_EQUITY As String = "PercentOfequity"

    Private Const DEFAULT_TRADE_SIZE As Double = 100
    Private Const DEFAULT_FIXED_AMOUNT As Double = 10000
    Private Const DEFAULT_PERCENT_OF_EQUITY As Double = 5

    Private moSymbol As INSSymbol
    Private mdDate As Date
    Private mdPrice As Double
    Private mnAdvisor As Integer
    Private moOrderSupport As IOrderSupport
    Private msProfile As String
    Private mbOptions As Boolean
    Private msAccount As String
    Private mdEquity As Double
    Private mdBuyingPower As Double

    ''' <summary>Sizes trades in the symbol at dPrice, the close on dDate. bOptions sizes option trades (contracts of 100).</summary>
    Public Sub New(ByVal oSymbol As INSSymbol, ByVal dDate As Date, ByVal dPrice As Double, ByVal nAdvisor As Integer, _
                   ByVal oOrderSupport As IOrderSupport, ByVal sProfile As String, ByVal bOptions As Boolean)
        moSymbol = oSymbol
        mdDate = dDate
        mdPrice = dPrice
        mnAdvisor = nAdvisor
        moOrderSupport = oOrderSupport
        msProfile = sProfile
        mbOptions = bOptions
    End Sub

    ''' <summary>Takes the account's equity and buying power from the order support.</summary>
    Public Sub UpdateAccount(ByVal sAccount As String)
        Dim dMargin, dStartingBalance, dAllocated As Double
        msAccount = sAccount
        mdEquity = 0
        mdBuyingPower = 0
        If moOrderSupport IsNot Nothing AndAlso moOrderSupport.IsAccountSupported(sAccount) Then
            moOrderSupport.GetAccountSupport(sAccount, dMargin, mdEquity, mdBuyingPower, dStartingBalance, dAllocated)
        End If
    End Sub

    Public ReadOnly Property Equity() As Double
        Get
            Return mdEquity
        End Get
    End Property

    ''' <summary>Reads the allocation settings from a section of the profile's settings (a trade of 100 when none are saved).</summary>
    Public Function LoadParameters(ByVal oIni As CIni, ByVal sSection As String, ByVal oDP As CNSDPBase) As TypeTradeSizeParameters
        Dim tParams As TypeTradeSizeParameters
        tParams.sVTSelectedMethod = oIni.LoadData(sSection, "Method", METHOD_FIXED_TRADE_SIZE)
        tParams.dFixedTradeSize = oIni.LoadData(sSection, METHOD_FIXED_TRADE_SIZE, DEFAULT_TRADE_SIZE)
        tParams.dFixedAmount = oIni.LoadData(sSection, METHOD_FIXED_AMOUNT, DEFAULT_FIXED_AMOUNT)
        tParams.dPercentOfEQuity = oIni.LoadData(sSection, "PercentOfEquity", DEFAULT_PERCENT_OF_EQUITY)
        Return tParams
    End Function

    ''' <summary>
    ''' The quantity the method gives at the price: the fixed size itself, or the money (fixed, or
    ''' the percent of equity) divided by the price of one unit (a share, or 100 shares for an
    ''' option contract). bRound rounds down to whole units.
    ''' </summary>
    Public Function VTGetMethodQuantity(ByVal oDP As CNSDPBase, ByVal tParams As TypeTradeSizeParameters, ByVal bRound As Boolean) As Double
        Dim dAmount As Double
        Dim dQuantity As Double
        Dim dUnitPrice As Double = UnitPrice()

        Select Case If(tParams.sVTSelectedMethod, String.Empty).ToUpper
            Case METHOD_FIXED_TRADE_SIZE.ToUpper
                dQuantity = tParams.dFixedTradeSize
            Case METHOD_FIXED_AMOUNT.ToUpper
                dAmount = tParams.dFixedAmount
            Case METHOD_PERCENT_OF_EQUITY.ToUpper
                dAmount = tParams.dPercentOfEQuity / 100 * mdEquity
        End Select
        If dAmount > 0 Then
            If dUnitPrice <= 0 Then Return 0
            dQuantity = dAmount / dUnitPrice
        End If
        If bRound Then dQuantity = Math.Floor(dQuantity)
        Return dQuantity
    End Function

    ''' <summary>
    ''' The money one unit of the plan ties up at record nRec: the underlyer's close times the
    ''' symbol's margin requirement (all of it where none is set), and for option legs the option's
    ''' price times 100.
    ''' </summary>
    Public Function Margin(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal oPlan As ITradePlan) As Double
        Dim dValue As Double
        If oDP Is Nothing OrElse nRec < 0 OrElse nRec >= oDP.NumRec Then Return 0
        If oPlan Is Nothing OrElse oPlan.Steps.Count = 0 OrElse Not oPlan.HasOptionOrders Then
            Return oDP.Close(nRec) * MarginRatio()
        End If
        oPlan.IdentifyLegs()
        For nLeg As Integer = 0 To oPlan.LegCount - 1
            Dim oOrder As ITradePlanOrder = oPlan.FirstOrder(nLeg)
            If oOrder Is Nothing Then Continue For
            Dim oOption As IOption = oOrder.GetOptionContract(oDP, nRec)
            If oOption Is Nothing OrElse oDP.OptionData Is Nothing Then
                dValue += oDP.Close(nRec) * MarginRatio()
            Else
                dValue += Math.Abs(oDP.OptionData.OptionPrice(oDP.Date(nRec), oOption.Call, oOption.StrikePrice, oOption.ExpirationDate, oDP.Close(nRec))) * 100
            End If
        Next
        Return dValue
    End Function

    Private Function MarginRatio() As Double
        If moSymbol Is Nothing OrElse moSymbol.Margin <= 0 OrElse moSymbol.Margin > 1 Then Return 1
        Return moSymbol.Margin
    End Function

    Private Function UnitPrice() As Double
        Dim dFactor As Double = 1
        If moSymbol IsNot Nothing AndAlso moSymbol.PriceFactor > 0 Then dFactor = moSymbol.PriceFactor
        If mbOptions Then Return mdPrice * 100
        Return mdPrice * dFactor
    End Function

End Class
