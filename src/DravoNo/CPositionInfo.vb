''' <summary>
''' One position (or planned leg) a trade plan holds: the symbol or option contract, how many, at what
''' price it was entered and what the underlying stood at then, and for options the contract choice
''' (in the money, expiration, strike offset, roll) and the quotes, implied volatility and interest by
''' record that the profit curves use.
''' </summary>
Public Class CPositionInfo
    Public Symbol As String
    Public Country As String
    Public Exchange As String
    Public SymbolType As enuSymbolType
    Public OrderClass As IOrder.enuOrderClass
    Public LegID As Integer
    Public Contract As IOption
    Public Quantity As Single
    Public Open As Boolean
    Public EntryPrice As Double
    Public StockPriceAtEntry As Double
    Public Bid As Double
    Public Ask As Double
    Public Volume As Double
    Public IVActual As Double
    Public IV() As Single
    Public Interest() As Single
    Public OptionITM As Boolean
    Public OptionExpiration As Integer
    Public OptionOffsetAmount As Single
    Public OptionRoll As Integer

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A position that is open (bOpen) or planned, with its implied volatility and interest by
    ''' record sized to the series oDP (none without one).
    ''' </summary>
    Public Sub New(ByVal oDP As CNSDPBase, ByVal bOpen As Boolean)
        Open = bOpen
        If oDP IsNot Nothing AndAlso oDP.NumRec > 0 Then
            ReDim IV(oDP.NumRec - 1)
            ReDim Interest(oDP.NumRec - 1)
        End If
    End Sub
End Class
