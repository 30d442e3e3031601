' Stand-in for a broker's order object (DravoNo.IOrder) in the paper broker (see CPaperBrokerClient).
Imports System.IO

''' <summary>One order at the paper broker: what was asked, and what became of it.</summary>
Public Class CPaperOrder
    Implements IOrder

    Public Property AccountName As String = String.Empty Implements IOrder.AccountName
    Public Property Symbol As String = String.Empty Implements IOrder.Symbol
    Public Property Country As String = String.Empty Implements IOrder.Country
    Public Property Exchange As String = String.Empty Implements IOrder.Exchange
    Public Property SymbolType As enuSymbolType Implements IOrder.SymbolType
    Public Property UnderlyerSymbol As String = String.Empty Implements IOrder.UnderlyerSymbol
    Public Property UnderlyerCountry As String = String.Empty Implements IOrder.UnderlyerCountry
    Public Property UnderlyerExchange As String = String.Empty Implements IOrder.UnderlyerExchange
    Public Property UnderlyerSymbolType As enuSymbolType Implements IOrder.UnderlyerSymbolType
    Public Property OptionContract As IOption Implements IOrder.OptionContract
    Public Property Periodicity As enuPeriodicity Implements IOrder.Periodicity
    Public Property Compression As Short Implements IOrder.Compression
    Public Property PriceFactor As Double = 1 Implements IOrder.PriceFactor
    Public Property Margin As Double Implements IOrder.Margin
    Public Property Acknowledged As Boolean Implements IOrder.Acknowledged
    Public Property Submitted As Boolean Implements IOrder.Submitted
    Public Property BarSubmittedDate As Date Implements IOrder.BarSubmittedDate
    Public Property BarExecutedDate As Date Implements IOrder.BarExecutedDate
    Public Property OrderClass As IOrder.enuOrderClass Implements IOrder.OrderClass
    Public Property OrderAction As IOrder.enuOrderAction Implements IOrder.OrderAction
    Public Property ExecutionDate As Date Implements IOrder.ExecutionDate
    Public Property ExecutionPrice As Double Implements IOrder.ExecutionPrice
    Public Property OrderEvent As IOrder.enuOrderEvent Implements IOrder.OrderEvent
    Public Property OrderDate As Date Implements IOrder.OrderDate
    Public Property OrderBeingReplaced As IOrder Implements IOrder.OrderBeingReplaced
    Public Property OrderNumber As String = String.Empty Implements IOrder.OrderNumber
    Public Property OrderType As IOrder.enuOrderType Implements IOrder.OrderType
    Public Property LastPrice As Double Implements IOrder.LastPrice
    Public Property Commission As Double Implements IOrder.Commission
    Public Property TrailOffset As Double Implements IOrder.TrailOffset
    Public Property Quantity As Single Implements IOrder.Quantity
    Public Property QuantityFilledLast As Single Implements IOrder.QuantityFilledLast
    Public Property QuantityFilled As Single Implements IOrder.QuantityFilled
    Public Property QuantityRemaining As Single Implements IOrder.QuantityRemaining
    Public Property QuantityInPosition As Single Implements IOrder.QuantityInPosition
    Public Property Replaceable As Boolean = True Implements IOrder.Replaceable
    Public Property Route As String = String.Empty Implements IOrder.Route
    Public Property LimitPrice As Double Implements IOrder.LimitPrice
    Public Property StopPrice As Double Implements IOrder.StopPrice
    Public Property StopLossType As Boolean Implements IOrder.StopLossType
    Public Property TimeInForce As IOrder.enuTimeInForce Implements IOrder.TimeInForce
    Public Property TimeLimit As Integer Implements IOrder.TimeLimit
    Public Property OrderAtTime As Date Implements IOrder.OrderAtTime
    Public Property Token As String = String.Empty Implements IOrder.Token
    Public Property Message As String = String.Empty Implements IOrder.Message

    ''' <summary>True for the actions that add to a long position or cover a short one.</summary>
    Public ReadOnly Property Buys() As Boolean
        Get
            Return OrderAction = IOrder.enuOrderAction.enuBuy OrElse OrderAction = IOrder.enuOrderAction.enuCover
        End Get
    End Property

    Public Function Clone() As IOrder Implements IOrder.Clone
        Return DirectCast(MemberwiseClone(), CPaperOrder)
    End Function

    Public Sub CopyProperties(ByVal oOrderSource As IOrder) Implements IOrder.CopyProperties
        For Each oProperty As Reflection.PropertyInfo In GetType(IOrder).GetProperties()
            If oProperty.CanRead AndAlso oProperty.CanWrite Then oProperty.SetValue(Me, oProperty.GetValue(oOrderSource, Nothing), Nothing)
        Next
    End Sub

    ''' <summary>Orders sort by their number.</summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As IOrder = TryCast(obj, IOrder)
        If oOther Is Nothing Then Return 1
        Return String.Compare(OrderNumber, oOther.OrderNumber, StringComparison.Ordinal)
    End Function

    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements IOrder.ToBinary
        With oWriter
            .Write(AccountName) : .Write(Symbol) : .Write(Country) : .Write(Exchange) : .Write(CInt(SymbolType))
            .Write(UnderlyerSymbol) : .Write(UnderlyerCountry) : .Write(UnderlyerExchange) : .Write(CInt(UnderlyerSymbolType))
            .Write(CInt(Periodicity)) : .Write(Compression)
            .Write(CInt(OrderClass)) : .Write(CInt(OrderAction)) : .Write(CInt(OrderType)) : .Write(CInt(TimeInForce)) : .Write(CInt(OrderEvent))
            .Write(OrderNumber) : .Write(Token) : .Write(Route) : .Write(If(Message, String.Empty))
            .Write(Quantity) : .Write(QuantityFilled) : .Write(QuantityRemaining)
            .Write(LimitPrice) : .Write(StopPrice) : .Write(ExecutionPrice) : .Write(LastPrice) : .Write(Commission)
            .Write(OrderDate.Ticks) : .Write(ExecutionDate.Ticks) : .Write(BarSubmittedDate.Ticks) : .Write(BarExecutedDate.Ticks)
            .Write(Acknowledged) : .Write(Submitted)
        End With
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader) Implements IOrder.FromBinary
        With oReader
            AccountName = .ReadString : Symbol = .ReadString : Country = .ReadString : Exchange = .ReadString : SymbolType = CType(.ReadInt32, enuSymbolType)
            UnderlyerSymbol = .ReadString : UnderlyerCountry = .ReadString : UnderlyerExchange = .ReadString : UnderlyerSymbolType = CType(.ReadInt32, enuSymbolType)
            Periodicity = CType(.ReadInt32, enuPeriodicity) : Compression = .ReadInt16
            OrderClass = CType(.ReadInt32, IOrder.enuOrderClass) : OrderAction = CType(.ReadInt32, IOrder.enuOrderAction)
            OrderType = CType(.ReadInt32, IOrder.enuOrderType) : TimeInForce = CType(.ReadInt32, IOrder.enuTimeInForce) : OrderEvent = CType(.ReadInt32, IOrder.enuOrderEvent)
            OrderNumber = .ReadString : Token = .ReadString : Route = .ReadString : Message = .ReadString
            Quantity = .ReadSingle : QuantityFilled = .ReadSingle : QuantityRemaining = .ReadSingle
            LimitPrice = .ReadDouble : StopPrice = .ReadDouble : ExecutionPrice = .ReadDouble : LastPrice = .ReadDouble : Commission = .ReadDouble
            OrderDate = New Date(.ReadInt64) : ExecutionDate = New Date(.ReadInt64) : BarSubmittedDate = New Date(.ReadInt64) : BarExecutedDate = New Date(.ReadInt64)
            Acknowledged = .ReadBoolean : Submitted = .ReadBoolean
        End With
    End Sub

End Class
