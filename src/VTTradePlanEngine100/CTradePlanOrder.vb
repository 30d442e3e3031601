Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo
Imports EvveRen

''' <summary>
''' One order of a trade plan's condition: what it trades (class, leg, option selection), how (type,
''' action, time in force, route), how much (a quantity, or a percent of the plan's quantity), where
''' its stop and limit prices lie (an offset in a unit and direction), and what became of it at the
''' broker (submitted, filled, its order number and token, prices and dates). Its members are
''' private, so callers reach it through ITradePlanOrder.
''' </summary>
Public Class CTradePlanOrder
    Implements DravoNo.ITradePlanOrder

    ''' <summary>The submitted date of an order that was not submitted yet.</summary>
    Private Shared ReadOnly BASE_DATE As Date = #1/1/1970#

    ''' <summary>
    ''' A new order starts as a market order, good for the day, on the default route and with leg
    ''' -1; FromBinary replaces every one of these starting values.
    ''' </summary>
    Private mnOrderType As IOrder.enuOrderType = IOrder.enuOrderType.enuMarket
    Private mnOrderClass As IOrder.enuOrderClass
    Private mnOrderAction As IOrder.enuOrderAction
    Private mnOrderTIF As IOrder.enuTimeInForce = IOrder.enuTimeInForce.enuDay
    Private msOrderRoute As String = COrderUtils.DefaultRoute
    ''' <summary>
    ''' LegID is saved by ToBinary but left out of CompareTo, so two orders on different legs with
    ''' the same settings compare as equal.
    ''' </summary>
    Private mnLegID As Integer = -1
    ''' <summary>
    ''' A fixed quantity above zero wins over the percent in OrderSummary. ValidateOrder only needs
    ''' one of the two to be above zero.
    ''' </summary>
    Private mfQuantity As Single
    Private mfQuantityPercent As Single
    Private mbAllorNone As Boolean
    ''' <summary>
    ''' How the offset is read depends on its unit. With OFFSET_UNIT_SPECIFIC_PRICE the offset is
    ''' the stop price itself; with any other unit it is resolved against a price series in
    ''' PriceText.
    ''' </summary>
    Private mdStopOffset As Double
    Private mnStopOffsetUnit As IOrder.enuOffsetUnit = IOrder.enuOffsetUnit.enuOffsetUnitPoints
    Private mnStopOffsetDirection As IOrder.enuOffsetDirection
    Private mdLimitOffset As Double
    Private mnLimitOffsetUnit As IOrder.enuOffsetUnit = IOrder.enuOffsetUnit.enuOffsetUnitPoints
    Private mnLimitOffsetDirection As IOrder.enuOffsetDirection
    ''' <summary>
    ''' AdjustedOffset and Adjusting are saved and restored but left out of CompareTo.
    ''' </summary>
    Private mdAdjustedOffset As Double
    Private mbAdjusting As Boolean
    ''' <summary>
    ''' This is the period count passed to COrderUtils.GetPriceFromOffset whenever PriceText
    ''' resolves an offset.
    ''' </summary>
    Private mnATRPeriods As Integer = COrderUtils.DefaultATRPeriods
    Private mnTimeLimit As Integer
    Private mbTriggerAtTime As Boolean
    Private mdTriggerTime As Date
    ''' <summary>
    ''' The resolved contract is cached here but never written; only msOptionSymbol is saved.
    ''' FromBinary clears this field, so the contract is looked up again after a load.
    ''' </summary>
    Private moOptionContract As IOption
    ''' <summary>
    ''' This field never holds Nothing. It starts empty, the OptionContract setter coalesces to
    ''' empty, and ReadString returns a string. GetOptionContract relies on this when it reads
    ''' .Length.
    ''' </summary>
    Private msOptionSymbol As String = String.Empty
    Private mbOptionITM As Boolean
    Private mnOptionRoll As Integer
    Private mnOptionExpiration As Integer
    Private mnOptionOffset As Integer
    Private mfOptionOffsetAmount As Single
    Private mbUseWeeklyOptions As Boolean
    ''' <summary>
    ''' These strings start empty, but their setters accept Nothing. ToBinary coalesces them for
    ''' that reason.
    ''' </summary>
    Private msOrderNumber As String = String.Empty
    Private msOrderToken As String = String.Empty
    Private msToken As String = String.Empty
    Private mnOrderEvent As IOrder.enuOrderEvent
    Private mbOrderSubmitted As Boolean
    Private mbOrderFilled As Boolean
    Private mbOrderError As Boolean
    ''' <summary>
    ''' Both dates start at BASE_DATE. In the OLE Automation form this becomes 25569, the day count
    ''' from 30 Dec 1899 to 1 Jan 1970.
    ''' </summary>
    Private mdDateSubmitted As Date = BASE_DATE
    Private mdDateExecuted As Date = BASE_DATE
    Private mdSubmittedPrice As Double
    Private mdSubmittedStopPrice As Double
    Private mdExecutedPrice As Double

#Region "Binary data, copies, comparison"

    ''' <summary>
    ''' Writes every field in the order FromBinary reads it: the settings, the option selection
    ''' (the contract by its symbol), then the broker state. Dates are OLE Automation doubles.
    ''' </summary>
    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements ITradePlanOrder.ToBinary
        ' The byte layout is positional and carries no field tags. Any field added, removed or
        ' reordered here must change in the same place in FromBinary, or every value read after it
        ' shifts.
        With oWriter
            .Write(CInt(mnOrderType))
            .Write(CInt(mnOrderClass))
            .Write(CInt(mnOrderAction))
            .Write(CInt(mnOrderTIF))
            ' BinaryWriter.Write(String) throws on Nothing, so each string is written as empty
            ' instead.
            .Write(If(msOrderRoute, String.Empty))
            .Write(mnLegID)
            .Write(mfQuantity)
            .Write(mfQuantityPercent)
            .Write(mbAllorNone)
            .Write(mdStopOffset)
            .Write(CInt(mnStopOffsetUnit))
            .Write(CInt(mnStopOffsetDirection))
            .Write(mdLimitOffset)
            .Write(CInt(mnLimitOffsetUnit))
            .Write(CInt(mnLimitOffsetDirection))
            .Write(mdAdjustedOffset)
            .Write(mbAdjusting)
            .Write(mnATRPeriods)
            .Write(mnTimeLimit)
            .Write(mbTriggerAtTime)
            ' Only the trigger time is saved here; TriggerTime is not part of CompareTo.
            .Write(mdTriggerTime.ToOADate())
            ' The option is saved by its symbol only. The IOption object itself cannot be written.
            .Write(If(msOptionSymbol, String.Empty))
            .Write(mbOptionITM)
            .Write(mnOptionRoll)
            .Write(mnOptionExpiration)
            .Write(mnOptionOffset)
            .Write(mfOptionOffsetAmount)
            .Write(mbUseWeeklyOptions)
            .Write(If(msOrderNumber, String.Empty))
            .Write(If(msOrderToken, String.Empty))
            .Write(If(msToken, String.Empty))
            ' Enums are written as Int32. The numeric values of the enum members are therefore
            ' part of the saved format.
            .Write(CInt(mnOrderEvent))
            .Write(mbOrderSubmitted)
            .Write(mbOrderFilled)
            .Write(mbOrderError)
            .Write(mdDateSubmitted.ToOADate())
            .Write(mdDateExecuted.ToOADate())
            .Write(mdSubmittedPrice)
            .Write(mdSubmittedStopPrice)
            .Write(mdExecutedPrice)
        End With
    End Sub

    ''' <summary>Reads what ToBinary writes. The option contract comes back from its symbol when GetOptionContract looks it up.</summary>
    Public Sub FromBinary(ByVal oReader As BinaryReader) Implements ITradePlanOrder.FromBinary
        With oReader
            ' The casts do not check the integer against the enum's defined members. An unknown
            ' stored value is kept as it is.
            mnOrderType = CType(.ReadInt32(), IOrder.enuOrderType)
            mnOrderClass = CType(.ReadInt32(), IOrder.enuOrderClass)
            mnOrderAction = CType(.ReadInt32(), IOrder.enuOrderAction)
            mnOrderTIF = CType(.ReadInt32(), IOrder.enuTimeInForce)
            ' A string that was saved from Nothing comes back as an empty string, never Nothing.
            msOrderRoute = .ReadString()
            mnLegID = .ReadInt32()
            mfQuantity = .ReadSingle()
            mfQuantityPercent = .ReadSingle()
            mbAllorNone = .ReadBoolean()
            mdStopOffset = .ReadDouble()
            mnStopOffsetUnit = CType(.ReadInt32(), IOrder.enuOffsetUnit)
            mnStopOffsetDirection = CType(.ReadInt32(), IOrder.enuOffsetDirection)
            mdLimitOffset = .ReadDouble()
            mnLimitOffsetUnit = CType(.ReadInt32(), IOrder.enuOffsetUnit)
            mnLimitOffsetDirection = CType(.ReadInt32(), IOrder.enuOffsetDirection)
            mdAdjustedOffset = .ReadDouble()
            mbAdjusting = .ReadBoolean()
            mnATRPeriods = .ReadInt32()
            mnTimeLimit = .ReadInt32()
            mbTriggerAtTime = .ReadBoolean()
            mdTriggerTime = Date.FromOADate(.ReadDouble())
            msOptionSymbol = .ReadString()
            ' The contract is dropped so that a contract from before the read cannot outlive the
            ' symbol just loaded. GetOptionContract resolves it again on demand.
            moOptionContract = Nothing
            mbOptionITM = .ReadBoolean()
            mnOptionRoll = .ReadInt32()
            mnOptionExpiration = .ReadInt32()
            mnOptionOffset = .ReadInt32()
            mfOptionOffsetAmount = .ReadSingle()
            mbUseWeeklyOptions = .ReadBoolean()
            msOrderNumber = .ReadString()
            msOrderToken = .ReadString()
            msToken = .ReadString()
            mnOrderEvent = CType(.ReadInt32(), IOrder.enuOrderEvent)
            mbOrderSubmitted = .ReadBoolean()
            mbOrderFilled = .ReadBoolean()
            mbOrderError = .ReadBoolean()
            mdDateSubmitted = Date.FromOADate(.ReadDouble())
            mdDateExecuted = Date.FromOADate(.ReadDouble())
            mdSubmittedPrice = .ReadDouble()
            mdSubmittedStopPrice = .ReadDouble()
            mdExecutedPrice = .ReadDouble()
        End With
    End Sub

    Public Function Clone() As ITradePlanOrder Implements ITradePlanOrder.Clone
        ' MemberwiseClone copies fields one by one. The clone shares the same IOption object as
        ' the original, while every value field and flag is copied.
        Dim oClone As CTradePlanOrder = CType(Me.MemberwiseClone(), CTradePlanOrder)
        Return oClone
    End Function

    ''' <summary>
    ''' 0 when the settings match (what the order does, not what became of it at the broker);
    ''' otherwise the first that differs, compared from oOrder toward this one.
    ''' </summary>
    Public Function CompareTo(ByVal oOrder As ITradePlanOrder) As Integer Implements ITradePlanOrder.CompareTo
        ' Each setting is compared in turn, and the first nonzero result is returned. The result
        ' is from oOrder's side: if oOrder.Quantity is 200 and this one's is 100, the method
        ' returns 1. LegID, the adjusted offset, the trigger time, the option symbol and the
        ' broker state are not compared.
        Dim n As Integer
        n = oOrder.OrderType.CompareTo(mnOrderType) : If n <> 0 Then Return n
        n = oOrder.OrderClass.CompareTo(mnOrderClass) : If n <> 0 Then Return n
        n = oOrder.OrderAction.CompareTo(mnOrderAction) : If n <> 0 Then Return n
        n = oOrder.OrderTIF.CompareTo(mnOrderTIF) : If n <> 0 Then Return n
        ' Route names that differ only in case are equal here. By String.Compare rules, a Nothing
        ' route sorts before any string.
        n = String.Compare(oOrder.OrderRoute, msOrderRoute, StringComparison.OrdinalIgnoreCase) : If n <> 0 Then Return n
        ' Single.CompareTo is exact. 0.1 and 0.10000001 differ if their stored bits differ.
        n = oOrder.Quantity.CompareTo(mfQuantity) : If n <> 0 Then Return n
        n = oOrder.QuantityPercent.CompareTo(mfQuantityPercent) : If n <> 0 Then Return n
        n = oOrder.AllorNone.CompareTo(mbAllorNone) : If n <> 0 Then Return n
        n = oOrder.StopOffset.CompareTo(mdStopOffset) : If n <> 0 Then Return n
        n = oOrder.StopOffsetUnit.CompareTo(mnStopOffsetUnit) : If n <> 0 Then Return n
        n = oOrder.StopOffsetDirection.CompareTo(mnStopOffsetDirection) : If n <> 0 Then Return n
        n = oOrder.LimitOffset.CompareTo(mdLimitOffset) : If n <> 0 Then Return n
        n = oOrder.LimitOffsetUnit.CompareTo(mnLimitOffsetUnit) : If n <> 0 Then Return n
        n = oOrder.LimitOffsetDirection.CompareTo(mnLimitOffsetDirection) : If n <> 0 Then Return n
        n = oOrder.ATRPeriods.CompareTo(mnATRPeriods) : If n <> 0 Then Return n
        n = oOrder.TimeLimit.CompareTo(mnTimeLimit) : If n <> 0 Then Return n
        n = oOrder.TriggerAtTime.CompareTo(mbTriggerAtTime) : If n <> 0 Then Return n
        n = oOrder.OptionITM.CompareTo(mbOptionITM) : If n <> 0 Then Return n
        n = oOrder.OptionRoll.CompareTo(mnOptionRoll) : If n <> 0 Then Return n
        n = oOrder.OptionExpiration.CompareTo(mnOptionExpiration) : If n <> 0 Then Return n
        n = oOrder.OptionOffset.CompareTo(mnOptionOffset) : If n <> 0 Then Return n
        n = oOrder.OptionOffsetAmount.CompareTo(mfOptionOffsetAmount) : If n <> 0 Then Return n
        ' The last setting's result is returned whether it is zero or not.
        Return oOrder.UseWeeklyOptions.CompareTo(mbUseWeeklyOptions)
    End Function

#End Region

#Region "What the order trades and where its prices lie"

    ''' <summary>
    ''' Calls, puts and the general option class all count as option orders. OrderSummary and
    ''' GetOptionContract use this to decide whether an option applies.
    ''' </summary>
    Private Function IsOptionClass() As Boolean
        Select Case mnOrderClass
            Case IOrder.enuOrderClass.enuCall, IOrder.enuOrderClass.enuPut, IOrder.enuOrderClass.ocOption
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The option the order trades at record nRec: its own contract, else the contract saved by
    ''' symbol, else the one its selection gives from the series' chain (in or out of the money
    ''' by the offset amount, the expiration that many months out). Nothing for an order that is
    ''' not an option's, or when the series has no chain.
    ''' </summary>
    Public Function GetOptionContract(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As IOption Implements ITradePlanOrder.GetOptionContract
        Dim oContract As IOptionContract
        ' A cached or assigned contract is returned before any check. An order whose class has
        ' since changed to a non-option class still gets it.
        If moOptionContract IsNot Nothing Then Return moOptionContract
        ' The chain is only reached when the order is an option order and the series has option
        ' data.
        If Not IsOptionClass() OrElse oDP Is Nothing OrElse oDP.OptionData Is Nothing Then Return Nothing
        ' A saved symbol takes priority over the selection. If the chain has no such symbol,
        ' Nothing is returned without trying the selection. nRec is ignored on this path.
        If msOptionSymbol.Length > 0 Then
            oContract = oDP.OptionData.GetOptionContract(msOptionSymbol)
            If oContract IsNot Nothing Then moOptionContract = oContract.Contract
        ElseIf nRec >= 0 AndAlso nRec < oDP.NumRec Then
            ' A put asks for puts; enuCall and ocOption both ask for calls. The offset amount is
            ' passed in points, and mnOptionOffset is not passed.
            oContract = oDP.OptionData.GetContractsByInTheMoney(mfOptionOffsetAmount, mbOptionITM, IOptionable.enuMoneyOffset.enuPoints, _
                            mnOptionRoll, mnOptionExpiration, mnOrderClass <> IOrder.enuOrderClass.enuPut, oDP.Close(nRec), oDP.Date(nRec), oDP.Symbol, mbUseWeeklyOptions)
        Else
            oContract = Nothing
        End If
        ' Nothing here means the lookup found no contract.
        If oContract Is Nothing Then Return Nothing
        Return oContract.Contract
    End Function

    ''' <summary>
    ''' A line such as "Buy 100 Stop 48.50 Day": the action, the quantity (in a trade, shares of the
    ''' plan's fInitialQuantity; else the percent), the type with its prices at record nRec when
    ''' the series is given (else the offsets), and the time in force. bShortHand leaves out the
    ''' time in force and route.
    ''' </summary>
    Public Function OrderSummary(ByVal bInTrade As Boolean, ByVal fInitialQuantity As Single, ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal bShortHand As Boolean) As String Implements ITradePlanOrder.OrderSummary
        Dim oText As New System.Text.StringBuilder
        Dim sQuantity As String

        ' Example: with no fixed quantity, a 50 percent share and an in-trade initial quantity of
        ' -200, the text is Abs(-200*50/100) = "100". Outside a trade the same order shows "50%".
        If mfQuantity > 0 Then
            sQuantity = mfQuantity.ToString()
        ElseIf bInTrade AndAlso fInitialQuantity <> 0 Then
            ' Abs keeps the shown share positive when the initial quantity is negative, as for a
            ' short position.
            sQuantity = Math.Abs(fInitialQuantity * mfQuantityPercent / 100).ToString()
        Else
            sQuantity = mfQuantityPercent.ToString() & "%"
        End If
        oText.Append(COrderUtils.OrderActionToString(mnOrderAction)).Append(" ").Append(sQuantity)
        ' Only enuPut shows "Put". Both enuCall and ocOption show "Call".
        If IsOptionClass() Then oText.Append(" ").Append(If(mnOrderClass = IOrder.enuOrderClass.enuPut, "Put", "Call"))
        oText.Append(" ").Append(COrderUtils.OrderTypeToString(mnOrderType))
        ' For a type that passes both the stop test and the limit test, the stop price is appended
        ' first, then the limit price.
        If COrderUtils.IsStopOrder(mnOrderType) Then oText.Append(" ").Append(PriceText(mdStopOffset, mnStopOffsetUnit, mnStopOffsetDirection, oDP, nRec))
        If COrderUtils.IsLimitOrder(mnOrderType) Then oText.Append(" ").Append(PriceText(mdLimitOffset, mnLimitOffsetUnit, mnLimitOffsetDirection, oDP, nRec))
        If Not bShortHand Then
            oText.Append(" ").Append(COrderUtils.OrderTIFToString(mnOrderTIF))
            ' The route is shown only when it is set and differs from COrderUtils.DefaultRoute. An
            ' order on the default route shows nothing here.
            If msOrderRoute IsNot Nothing AndAlso msOrderRoute.Length > 0 AndAlso msOrderRoute <> COrderUtils.DefaultRoute Then oText.Append(" ").Append(msOrderRoute)
        End If
        ' A filled order shows its fill price in place of "(submitted)". Filled is tested first,
        ' so when both flags are set only the fill appears.
        If mbOrderFilled Then
            oText.Append(" (filled ").Append(mdExecutedPrice.ToString()).Append(")")
        ElseIf mbOrderSubmitted Then
            oText.Append(" (submitted)")
        End If
        Return oText.ToString()
    End Function

    ''' <summary>
    ''' PriceText returns a price when the offset can be resolved on the series, or the raw offset
    ''' text when it cannot.
    ''' </summary>
    Private Function PriceText(ByVal dOffset As Double, ByVal nUnit As IOrder.enuOffsetUnit, ByVal nDirection As IOrder.enuOffsetDirection, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As String
        ' With a specific price, the offset already is the price, so no series is needed.
        If nUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE Then Return dOffset.ToString()
        ' A virtual-level offset is never resolved here. It falls through to the descriptive text,
        ' as does any call with no series or an out-of-range record.
        If oDP IsNot Nothing AndAlso nRec >= 0 AndAlso nRec < oDP.NumRec AndAlso nUnit <> IOrder.enuOffsetUnit.enuOffsetVirtualLevel Then
            ' After a fill, offsets are measured from the executed price; before that, from the
            ' close at nRec. A zero or negative executed price counts as not filled.
            Dim dBase As Double = If(mdExecutedPrice > 0, mdExecutedPrice, oDP.Close(nRec))
            Return COrderUtils.GetPriceFromOffset(oDP, nRec, mnATRPeriods, dOffset, nDirection, nUnit, dBase, True).ToString()
        End If
        ' Without a usable series, the text is the offset, its unit and its direction, separated
        ' by spaces.
        Return dOffset.ToString() & " " & COrderUtils.OffsetUnitToString(nUnit) & " " & COrderUtils.OffsetDirectionToString(nDirection)
    End Function

    ''' <summary>
    ''' Whether the order can be placed: it has an action, a quantity (or a percent), and a stop or
    ''' limit price for the types that need one; a time-triggered order needs its time.
    ''' </summary>
    Public Function ValidateOrder(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean Implements ITradePlanOrder.ValidateOrder
        ' The checks run in this order, and the first failure sets sError and stops. On success
        ' sError is not touched. Step and condition arrive zero-based and are shown one-based, so
        ' step 0, condition 2 reads "Step 1, condition 3".
        If mnOrderAction = IOrder.enuOrderAction.enuNoAction Then
            sError = TL("Step %1, condition %2: the order has no action (buy or sell).", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        ' This fails only when neither value is above zero. A negative fixed quantity with a
        ' positive percent still passes.
        If mfQuantity <= 0 AndAlso mfQuantityPercent <= 0 Then
            sError = TL("Step %1, condition %2: the order has no quantity.", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        ' Only specific-price stops are checked. A stop given as an offset in any other unit
        ' passes even with a zero offset.
        If COrderUtils.IsStopOrder(mnOrderType) AndAlso mnStopOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE AndAlso mdStopOffset <= 0 Then
            sError = TL("Step %1, condition %2: the stop order has no stop price.", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        ' The limit check mirrors the stop check and only covers specific-price limits.
        If COrderUtils.IsLimitOrder(mnOrderType) AndAlso mnLimitOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE AndAlso mdLimitOffset <= 0 Then
            sError = TL("Step %1, condition %2: the limit order has no limit price.", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        ' Date.MinValue is what mdTriggerTime holds when it was never set.
        If mbTriggerAtTime AndAlso mdTriggerTime = Date.MinValue Then
            sError = TL("Step %1, condition %2: the order triggers at a time but has none.", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Properties"

    Public Property OrderType() As IOrder.enuOrderType Implements ITradePlanOrder.OrderType
        Get
            Return mnOrderType
        End Get
        Set(ByVal value As IOrder.enuOrderType)
            mnOrderType = value
        End Set
    End Property

    Public Property OrderClass() As IOrder.enuOrderClass Implements ITradePlanOrder.OrderClass
        Get
            Return mnOrderClass
        End Get
        Set(ByVal value As IOrder.enuOrderClass)
            mnOrderClass = value
        End Set
    End Property

    Public Property OrderAction() As IOrder.enuOrderAction Implements ITradePlanOrder.OrderAction
        Get
            Return mnOrderAction
        End Get
        Set(ByVal value As IOrder.enuOrderAction)
            mnOrderAction = value
        End Set
    End Property

    Public Property OrderTIF() As IOrder.enuTimeInForce Implements ITradePlanOrder.OrderTIF
        Get
            Return mnOrderTIF
        End Get
        Set(ByVal value As IOrder.enuTimeInForce)
            mnOrderTIF = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts Nothing. OrderSummary then shows no route, and ToBinary writes it as
    ''' empty.
    ''' </summary>
    Public Property OrderRoute() As String Implements ITradePlanOrder.OrderRoute
        Get
            Return msOrderRoute
        End Get
        Set(ByVal value As String)
            msOrderRoute = value
        End Set
    End Property

    ''' <summary>
    ''' The starting value is -1.
    ''' </summary>
    Public Property LegID() As Integer Implements ITradePlanOrder.LegID
        Get
            Return mnLegID
        End Get
        Set(ByVal value As Integer)
            mnLegID = value
        End Set
    End Property

    Public Property Quantity() As Single Implements ITradePlanOrder.Quantity
        Get
            Return mfQuantity
        End Get
        Set(ByVal value As Single)
            mfQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' This is a percent of the plan's quantity, so 50 means half. OrderSummary divides it by 100.
    ''' </summary>
    Public Property QuantityPercent() As Single Implements ITradePlanOrder.QuantityPercent
        Get
            Return mfQuantityPercent
        End Get
        Set(ByVal value As Single)
            mfQuantityPercent = value
        End Set
    End Property

    Public Property AllorNone() As Boolean Implements ITradePlanOrder.AllorNone
        Get
            Return mbAllorNone
        End Get
        Set(ByVal value As Boolean)
            mbAllorNone = value
        End Set
    End Property

    Public Property StopOffset() As Double Implements ITradePlanOrder.StopOffset
        Get
            Return mdStopOffset
        End Get
        Set(ByVal value As Double)
            mdStopOffset = value
        End Set
    End Property

    Public Property StopOffsetUnit() As IOrder.enuOffsetUnit Implements ITradePlanOrder.StopOffsetUnit
        Get
            Return mnStopOffsetUnit
        End Get
        Set(ByVal value As IOrder.enuOffsetUnit)
            mnStopOffsetUnit = value
        End Set
    End Property

    Public Property StopOffsetDirection() As IOrder.enuOffsetDirection Implements ITradePlanOrder.StopOffsetDirection
        Get
            Return mnStopOffsetDirection
        End Get
        Set(ByVal value As IOrder.enuOffsetDirection)
            mnStopOffsetDirection = value
        End Set
    End Property

    Public Property LimitOffset() As Double Implements ITradePlanOrder.LimitOffset
        Get
            Return mdLimitOffset
        End Get
        Set(ByVal value As Double)
            mdLimitOffset = value
        End Set
    End Property

    Public Property LimitOffsetUnit() As IOrder.enuOffsetUnit Implements ITradePlanOrder.LimitOffsetUnit
        Get
            Return mnLimitOffsetUnit
        End Get
        Set(ByVal value As IOrder.enuOffsetUnit)
            mnLimitOffsetUnit = value
        End Set
    End Property

    Public Property LimitOffsetDirection() As IOrder.enuOffsetDirection Implements ITradePlanOrder.LimitOffsetDirection
        Get
            Return mnLimitOffsetDirection
        End Get
        Set(ByVal value As IOrder.enuOffsetDirection)
            mnLimitOffsetDirection = value
        End Set
    End Property

    ''' <summary>
    ''' The value is only kept and saved here; nothing in this class reads it back.
    ''' </summary>
    Public Property AdjustedOffset() As Double Implements ITradePlanOrder.AdjustedOffset
        Get
            Return mdAdjustedOffset
        End Get
        Set(ByVal value As Double)
            mdAdjustedOffset = value
        End Set
    End Property

    Public Property Adjusting() As Boolean Implements ITradePlanOrder.Adjusting
        Get
            Return mbAdjusting
        End Get
        Set(ByVal value As Boolean)
            mbAdjusting = value
        End Set
    End Property

    Public Property ATRPeriods() As Integer Implements ITradePlanOrder.ATRPeriods
        Get
            Return mnATRPeriods
        End Get
        Set(ByVal value As Integer)
            mnATRPeriods = value
        End Set
    End Property

    Public Property TimeLimit() As Integer Implements ITradePlanOrder.TimeLimit
        Get
            Return mnTimeLimit
        End Get
        Set(ByVal value As Integer)
            mnTimeLimit = value
        End Set
    End Property

    Public Property TriggerAtTime() As Boolean Implements ITradePlanOrder.TriggerAtTime
        Get
            Return mbTriggerAtTime
        End Get
        Set(ByVal value As Boolean)
            mbTriggerAtTime = value
        End Set
    End Property

    ''' <summary>
    ''' ValidateOrder rejects a time-triggered order while this is still Date.MinValue.
    ''' </summary>
    Public Property TriggerTime() As Date Implements ITradePlanOrder.TriggerTime
        Get
            Return mdTriggerTime
        End Get
        Set(ByVal value As Date)
            mdTriggerTime = value
        End Set
    End Property

    ''' <summary>The option contract the order trades; the plan keeps it by its symbol.</summary>
    Public Property OptionContract() As IOption Implements ITradePlanOrder.OptionContract
        Get
            Return moOptionContract
        End Get
        Set(ByVal value As IOption)
            ' Setting the contract also records its symbol, so the choice survives ToBinary.
            ' Setting Nothing clears the symbol, after which GetOptionContract falls back to the
            ' selection.
            moOptionContract = value
            ' A contract whose Symbol is Nothing is saved with an empty symbol.
            msOptionSymbol = If(value Is Nothing, String.Empty, If(value.Symbol, String.Empty))
        End Set
    End Property

    Public Property OptionITM() As Boolean Implements ITradePlanOrder.OptionITM
        Get
            Return mbOptionITM
        End Get
        Set(ByVal value As Boolean)
            mbOptionITM = value
        End Set
    End Property

    Public Property OptionRoll() As Integer Implements ITradePlanOrder.OptionRoll
        Get
            Return mnOptionRoll
        End Get
        Set(ByVal value As Integer)
            mnOptionRoll = value
        End Set
    End Property

    Public Property OptionExpiration() As Integer Implements ITradePlanOrder.OptionExpiration
        Get
            Return mnOptionExpiration
        End Get
        Set(ByVal value As Integer)
            mnOptionExpiration = value
        End Set
    End Property

    ''' <summary>
    ''' This value is saved and compared, but it is not passed to the chain lookup in
    ''' GetOptionContract.
    ''' </summary>
    Public Property OptionOffset() As Integer Implements ITradePlanOrder.OptionOffset
        Get
            Return mnOptionOffset
        End Get
        Set(ByVal value As Integer)
            mnOptionOffset = value
        End Set
    End Property

    Public Property OptionOffsetAmount() As Single Implements ITradePlanOrder.OptionOffsetAmount
        Get
            Return mfOptionOffsetAmount
        End Get
        Set(ByVal value As Single)
            mfOptionOffsetAmount = value
        End Set
    End Property

    Public Property UseWeeklyOptions() As Boolean Implements ITradePlanOrder.UseWeeklyOptions
        Get
            Return mbUseWeeklyOptions
        End Get
        Set(ByVal value As Boolean)
            mbUseWeeklyOptions = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any string, including Nothing. ToBinary writes Nothing as empty.
    ''' </summary>
    Public Property OrderNumber() As String Implements ITradePlanOrder.OrderNumber
        Get
            Return msOrderNumber
        End Get
        Set(ByVal value As String)
            msOrderNumber = value
        End Set
    End Property

    ''' <summary>The token the broker knows the order by (the plan links its order events through it).</summary>
    Public Property OrderToken() As String Implements ITradePlanOrder.OrderToken
        Get
            Return msOrderToken
        End Get
        Set(ByVal value As String)
            msOrderToken = value
        End Set
    End Property

    ''' <summary>
    ''' Token is kept apart from OrderToken; both are saved, and neither is part of CompareTo.
    ''' </summary>
    Public Property Token() As String Implements ITradePlanOrder.Token
        Get
            Return msToken
        End Get
        Set(ByVal value As String)
            msToken = value
        End Set
    End Property

    Public Property OrderEvent() As IOrder.enuOrderEvent Implements ITradePlanOrder.OrderEvent
        Get
            Return mnOrderEvent
        End Get
        Set(ByVal value As IOrder.enuOrderEvent)
            mnOrderEvent = value
        End Set
    End Property

    ''' <summary>
    ''' OrderSummary shows "(submitted)" when this is set and the order is not filled.
    ''' </summary>
    Public Property OrderSubmitted() As Boolean Implements ITradePlanOrder.OrderSubmitted
        Get
            Return mbOrderSubmitted
        End Get
        Set(ByVal value As Boolean)
            mbOrderSubmitted = value
        End Set
    End Property

    ''' <summary>
    ''' When set, OrderSummary shows the fill with ExecutedPrice instead of the submitted note.
    ''' </summary>
    Public Property OrderFilled() As Boolean Implements ITradePlanOrder.OrderFilled
        Get
            Return mbOrderFilled
        End Get
        Set(ByVal value As Boolean)
            mbOrderFilled = value
        End Set
    End Property

    Public Property OrderError() As Boolean Implements ITradePlanOrder.OrderError
        Get
            Return mbOrderError
        End Get
        Set(ByVal value As Boolean)
            mbOrderError = value
        End Set
    End Property

    ''' <summary>
    ''' This reads BASE_DATE until a submission date is set.
    ''' </summary>
    Public Property DateSubmitted() As Date Implements ITradePlanOrder.DateSubmitted
        Get
            Return mdDateSubmitted
        End Get
        Set(ByVal value As Date)
            mdDateSubmitted = value
        End Set
    End Property

    Public Property DateExecuted() As Date Implements ITradePlanOrder.DateExecuted
        Get
            Return mdDateExecuted
        End Get
        Set(ByVal value As Date)
            mdDateExecuted = value
        End Set
    End Property

    Public Property SubmittedPrice() As Double Implements ITradePlanOrder.SubmittedPrice
        Get
            Return mdSubmittedPrice
        End Get
        Set(ByVal value As Double)
            mdSubmittedPrice = value
        End Set
    End Property

    Public Property SubmittedStopPrice() As Double Implements ITradePlanOrder.SubmittedStopPrice
        Get
            Return mdSubmittedStopPrice
        End Get
        Set(ByVal value As Double)
            mdSubmittedStopPrice = value
        End Set
    End Property

    ''' <summary>
    ''' A value above zero makes PriceText measure offsets from this price instead of the close.
    ''' </summary>
    Public Property ExecutedPrice() As Double Implements ITradePlanOrder.ExecutedPrice
        Get
            Return mdExecutedPrice
        End Get
        Set(ByVal value As Double)
            mdExecutedPrice = value
        End Set
    End Property

#End Region

End Class
