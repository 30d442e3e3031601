' Contract for the money-conversion data of one instrument: margin, exchange rate, leverage, pip,
' spread and price factor. Margin and ExchangeRate are read-only here, so callers cannot assign
' them directly. They go through Calculate, SetCalculatedFields, SetMargin or SetExchangeRate
' instead.
Imports System.Runtime.InteropServices

<Guid("10CD0883-424F-497E-869C-887E0990431E")> _
Public Interface IProfitData

    ' Properties
    Property CurrencyIndicator() As enuGlobalCurrencyIndicator
    Property DefaultMargin() As Double
    Property DefaultExchangeRate() As Double
    Property PriceFactor() As Double
    ReadOnly Property PriceAdjustment() As Single
    Property Leverage() As Double
    Property Pip() As Double
    Property Spread() As Double
    Property SymbolType() As enuSymbolType
    ReadOnly Property Margin() As Double
    ReadOnly Property ExchangeRate() As Double
    ReadOnly Property ExchangeRateUSDBase() As Boolean

    Function IsValid() As Boolean
    ReadOnly Property IsMarginValid() As Boolean
    Sub SetCalculatedFields(ByVal dMargin As Double, ByVal dExchangeRate As Double)

    ' Methods
    Sub Calculate(ByVal nMarginRecord As Integer, ByVal dMarginPrice As Double, _
                  ByVal nExchangeRateRecord As Integer, ByVal dExchangeRatePrice As Double)

    ''' <summary>
    ''' Each setter has a record-number overload and a date overload, and returns a Boolean result.
    ''' </summary>
    Function SetMargin(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean
    Function SetMargin(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean
    Function SetExchangeRate(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean
    Function SetExchangeRate(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean

    Sub CalculateAdjustments(ByVal fClose As Single)

End Interface
