' Contract for one position in one instrument. It carries the instrument's identity (account,
' symbol, country, exchange, symbol type and underlyer), entry and exit data, live and pending
' quantities, profit figures and a list of transactions. Transactions are added, edited by number
' and deleted by number, and are read back one at a time through the default Transaction property
' or all at once as an array. ToBinary and FromBinary persist the position, and Clone and
' CopyProperties duplicate it.
Imports System.IO
Imports System.Runtime.InteropServices

<Guid("5E162188-35C6-43F9-88A1-F006CA14577F")> _
Public Interface IPosition
    Inherits IComparable

    'Binary Paramaters
    Sub ToBinary(ByVal oWriter As BinaryWriter)
    ''' <summary>
    ''' FromBinary must read fields in exactly the order and types that ToBinary wrote them, because
    ''' a BinaryReader stream has no field markers and one mismatch shifts every later value.
    ''' </summary>
    Sub FromBinary(ByVal oReader As BinaryReader)

    Function Clone() As IPosition
    Sub CopyProperties(ByVal oPositionSource As IPosition)

    Sub AddTransaction(ByVal sOrderNumber As String, ByVal dTransDate As Date, _
            ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal fQuantity As Single, _
            ByVal dPrice As Double, ByVal dCommission As Double, ByVal dFees As Double, ByVal dAmount As Double)
    Sub EditTransaction(ByVal nTransNumber As Integer, ByVal sOrderNumber As String, ByVal dTransDate As Date, _
            ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal fQuantity As Single, _
            ByVal dPrice As Double, ByVal dCommission As Double, ByVal dAmount As Double)
    Sub DeleteTransaction(ByVal nTransNumber As Integer)

    ''' <summary>
    ''' Value record for one transaction. The copy returned by the Transaction property is detached
    ''' from the position, so changing its fields has no effect on the position.
    ''' </summary>
    <Guid("59928E7D-D0C4-468C-B01D-2912C28D0BE1")> _
    Structure TypePositionTransaction
        ''' <summary>
        ''' MarshalAs BStr makes this string cross COM as a BSTR. The Dim fields below are public
        ''' members of the structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.BStr)> Public sOrderNumber As String
        Dim dTransDate As Date
        Dim nOrderAction As IOrder.enuOrderAction
        Dim nOrderType As IOrder.enuOrderType
        Dim fQuantity As Single
        Dim dPrice As Double
        Dim dCommission As Double
        Dim dFees As Double
        Dim dAmount As Double
    End Structure

    ' Properties
    Property AccountName() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property UnderlyerSymbol() As String
    Property UnderlyerCountry() As String
    Property UnderlyerExchange() As String
    Property UnderlyerSymbolType() As enuSymbolType
    Property ManagerID() As String
    Property OptionContract() As IOption
    Property PriceFactor() As Double
    Property Margin() As Double
    Property Advisor() As Integer
    Property Memo() As String

    Property Periodicity() As enuPeriodicity
    Property Compression() As Short
    Property EntryDate() As Date
    Property ExitDate() As Date
    Property EntryPrice() As Double
    Property ExitPrice() As Double

    Property BarEntryDate() As Date
    Property BarExitDate() As Date
    Property LastPrice() As Double
    Property AggregateQuantity() As Single
    Property CloseableQuantity() As Single
    Property PendingBuyQuantity() As Single
    Property PendingSellQuantity() As Single
    Property BarsInTrade() As Integer
    Property CurrentPL() As Double
    Property RealizedPL() As Double
    Property CurrentCommission() As Double

    ReadOnly Property NumTransactions() As Integer
    Default ReadOnly Property Transaction(ByVal nIndex As Integer) As TypePositionTransaction
    ReadOnly Property Transactions() As TypePositionTransaction()
End Interface
