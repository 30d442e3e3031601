' Stand-in for a broker's position objects (DravoNo.IPosition, IPositionManager) in the paper broker (see CPaperBrokerClient).
Imports System.IO

''' <summary>One held symbol of an account at the paper broker, with the fills that made it.</summary>
Public Class CPaperPosition
    Implements IPosition

    Private ReadOnly mcolTransactions As New List(Of IPosition.TypePositionTransaction)

    Public Property AccountName As String = String.Empty Implements IPosition.AccountName
    Public Property Symbol As String = String.Empty Implements IPosition.Symbol
    Public Property Country As String = String.Empty Implements IPosition.Country
    Public Property Exchange As String = String.Empty Implements IPosition.Exchange
    Public Property SymbolType As enuSymbolType Implements IPosition.SymbolType
    Public Property UnderlyerSymbol As String = String.Empty Implements IPosition.UnderlyerSymbol
    Public Property UnderlyerCountry As String = String.Empty Implements IPosition.UnderlyerCountry
    Public Property UnderlyerExchange As String = String.Empty Implements IPosition.UnderlyerExchange
    Public Property UnderlyerSymbolType As enuSymbolType Implements IPosition.UnderlyerSymbolType
    Public Property ManagerID As String = String.Empty Implements IPosition.ManagerID
    Public Property OptionContract As IOption Implements IPosition.OptionContract
    Public Property PriceFactor As Double = 1 Implements IPosition.PriceFactor
    Public Property Margin As Double Implements IPosition.Margin
    Public Property Advisor As Integer Implements IPosition.Advisor
    Public Property Memo As String = String.Empty Implements IPosition.Memo
    Public Property Periodicity As enuPeriodicity Implements IPosition.Periodicity
    Public Property Compression As Short Implements IPosition.Compression
    Public Property EntryDate As Date Implements IPosition.EntryDate
    Public Property ExitDate As Date Implements IPosition.ExitDate
    Public Property EntryPrice As Double Implements IPosition.EntryPrice
    Public Property ExitPrice As Double Implements IPosition.ExitPrice
    Public Property BarEntryDate As Date Implements IPosition.BarEntryDate
    Public Property BarExitDate As Date Implements IPosition.BarExitDate
    Public Property LastPrice As Double Implements IPosition.LastPrice
    Public Property AggregateQuantity As Single Implements IPosition.AggregateQuantity
    Public Property CloseableQuantity As Single Implements IPosition.CloseableQuantity
    Public Property PendingBuyQuantity As Single Implements IPosition.PendingBuyQuantity
    Public Property PendingSellQuantity As Single Implements IPosition.PendingSellQuantity
    Public Property BarsInTrade As Integer Implements IPosition.BarsInTrade
    Public Property CurrentPL As Double Implements IPosition.CurrentPL
    Public Property RealizedPL As Double Implements IPosition.RealizedPL
    Public Property CurrentCommission As Double Implements IPosition.CurrentCommission

    ''' <summary>
    ''' Books a fill: the quantity (negative for a sale) is added to the position at the price; an
    ''' addition averages the entry price, a reduction realizes its profit or loss.
    ''' </summary>
    Public Sub ApplyFill(ByVal sOrderNumber As String, ByVal dTime As Date, ByVal nAction As IOrder.enuOrderAction, ByVal nType As IOrder.enuOrderType, _
                         ByVal fSignedQuantity As Single, ByVal dPrice As Double)
        Dim fOld As Single = AggregateQuantity
        AddTransaction(sOrderNumber, dTime, nAction, nType, fSignedQuantity, dPrice, 0, 0, -fSignedQuantity * dPrice)
        If fOld = 0 OrElse Math.Sign(fOld) = Math.Sign(fSignedQuantity) Then
            EntryPrice = (EntryPrice * Math.Abs(fOld) + dPrice * Math.Abs(fSignedQuantity)) / (Math.Abs(fOld) + Math.Abs(fSignedQuantity))
            If fOld = 0 Then
                EntryDate = dTime
                BarEntryDate = dTime
            End If
        Else
            RealizedPL += (dPrice - EntryPrice) * Math.Min(Math.Abs(fSignedQuantity), Math.Abs(fOld)) * Math.Sign(fOld)
            ExitDate = dTime
            BarExitDate = dTime
            ExitPrice = dPrice
        End If
        AggregateQuantity = fOld + fSignedQuantity
        CloseableQuantity = AggregateQuantity
        SetLastPrice(dPrice)
    End Sub

    ''' <summary>A trade in the symbol: the position's last price and its open profit or loss at it.</summary>
    Public Sub SetLastPrice(ByVal dPrice As Double)
        LastPrice = dPrice
        CurrentPL = (dPrice - EntryPrice) * AggregateQuantity
    End Sub

    Public Sub AddTransaction(ByVal sOrderNumber As String, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, _
                              ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dFees As Double, ByVal dAmount As Double) Implements IPosition.AddTransaction
        Dim tTransaction As IPosition.TypePositionTransaction
        tTransaction.sOrderNumber = sOrderNumber
        tTransaction.dTransDate = dTransDate
        tTransaction.nOrderAction = nOrderAction
        tTransaction.nOrderType = nOrderType
        tTransaction.fQuantity = fQuantity
        tTransaction.dPrice = dPrice
        tTransaction.dCommission = dCommission
        tTransaction.dFees = dFees
        tTransaction.dAmount = dAmount
        mcolTransactions.Add(tTransaction)
    End Sub

    Public Sub EditTransaction(ByVal nTransNumber As Integer, ByVal sOrderNumber As String, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, _
                               ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dAmount As Double) Implements IPosition.EditTransaction
        Dim tTransaction As IPosition.TypePositionTransaction = mcolTransactions(nTransNumber)
        tTransaction.sOrderNumber = sOrderNumber
        tTransaction.dTransDate = dTransDate
        tTransaction.nOrderAction = nOrderAction
        tTransaction.nOrderType = nOrderType
        tTransaction.fQuantity = fQuantity
        tTransaction.dPrice = dPrice
        tTransaction.dCommission = dCommission
        tTransaction.dAmount = dAmount
        mcolTransactions(nTransNumber) = tTransaction
    End Sub

    Public Sub DeleteTransaction(ByVal nTransNumber As Integer) Implements IPosition.DeleteTransaction
        mcolTransactions.RemoveAt(nTransNumber)
    End Sub

    Public ReadOnly Property NumTransactions() As Integer Implements IPosition.NumTransactions
        Get
            Return mcolTransactions.Count
        End Get
    End Property

    Default Public ReadOnly Property Transaction(ByVal nIndex As Integer) As IPosition.TypePositionTransaction Implements IPosition.Transaction
        Get
            Return mcolTransactions(nIndex)
        End Get
    End Property

    Public ReadOnly Property Transactions() As IPosition.TypePositionTransaction() Implements IPosition.Transactions
        Get
            Return mcolTransactions.ToArray()
        End Get
    End Property

    Public Function Clone() As IPosition Implements IPosition.Clone
        Dim oClone As New CPaperPosition
        oClone.CopyProperties(Me)
        Return oClone
    End Function

    Public Sub CopyProperties(ByVal oPositionSource As IPosition) Implements IPosition.CopyProperties
        For Each oProperty As Reflection.PropertyInfo In GetType(IPosition).GetProperties()
            If oProperty.CanRead AndAlso oProperty.CanWrite Then oProperty.SetValue(Me, oProperty.GetValue(oPositionSource, Nothing), Nothing)
        Next
        mcolTransactions.Clear()
        mcolTransactions.AddRange(oPositionSource.Transactions)
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As IPosition = TryCast(obj, IPosition)
        If oOther Is Nothing Then Return 1
        Return String.Compare(AccountName & "|" & Symbol, oOther.AccountName & "|" & oOther.Symbol, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements IPosition.ToBinary
        With oWriter
            .Write(AccountName) : .Write(Symbol) : .Write(Country) : .Write(Exchange) : .Write(CInt(SymbolType))
            .Write(UnderlyerSymbol) : .Write(UnderlyerCountry) : .Write(UnderlyerExchange) : .Write(CInt(UnderlyerSymbolType))
            .Write(ManagerID) : .Write(EntryDate.Ticks) : .Write(EntryPrice) : .Write(LastPrice)
            .Write(AggregateQuantity) : .Write(CloseableQuantity) : .Write(RealizedPL)
            .Write(mcolTransactions.Count)
            For Each t As IPosition.TypePositionTransaction In mcolTransactions
                .Write(If(t.sOrderNumber, String.Empty)) : .Write(t.dTransDate.Ticks) : .Write(CInt(t.nOrderAction)) : .Write(CInt(t.nOrderType))
                .Write(t.fQuantity) : .Write(t.dPrice) : .Write(t.dCommission) : .Write(t.dFees) : .Write(t.dAmount)
            Next
        End With
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader) Implements IPosition.FromBinary
        With oReader
            AccountName = .ReadString : Symbol = .ReadString : Country = .ReadString : Exchange = .ReadString : SymbolType = CType(.ReadInt32, enuSymbolType)
            UnderlyerSymbol = .ReadString : UnderlyerCountry = .ReadString : UnderlyerExchange = .ReadString : UnderlyerSymbolType = CType(.ReadInt32, enuSymbolType)
            ManagerID = .ReadString : EntryDate = New Date(.ReadInt64) : EntryPrice = .ReadDouble : LastPrice = .ReadDouble
            AggregateQuantity = .ReadSingle : CloseableQuantity = .ReadSingle : RealizedPL = .ReadDouble
            mcolTransactions.Clear()
            For i As Integer = 1 To .ReadInt32
                AddTransaction(.ReadString, New Date(.ReadInt64), CType(.ReadInt32, IOrder.enuOrderAction), CType(.ReadInt32, IOrder.enuOrderType), _
                               .ReadSingle, .ReadDouble, .ReadDouble, .ReadDouble, .ReadDouble)
            Next
        End With
        BarEntryDate = EntryDate
    End Sub

End Class

''' <summary>
''' The positions an account holds in one underlyer (the stock and the options on it), under the
''' ID its account and underlyer give.
''' </summary>
Public Class CPaperPositionManager
    Implements IPositionManager

    Private ReadOnly mcolPositions As New List(Of IPosition)

    Public Property ID As String = String.Empty Implements IPositionManager.ID
    Public Property AccountName As String = String.Empty Implements IPositionManager.AccountName
    Public Property Symbol As String = String.Empty Implements IPositionManager.Symbol
    Public Property Country As String = String.Empty Implements IPositionManager.Country
    Public Property Exchange As String = String.Empty Implements IPositionManager.Exchange
    Public Property SymbolType As enuSymbolType Implements IPositionManager.SymbolType
    Public Property Grouping As String = String.Empty Implements IPositionManager.Grouping

    Public Shared Function MakeID(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return String.Join("|", sAccountName, sSymbol, sCountry, sExchange, CInt(nSymbolType).ToString()).ToUpperInvariant()
    End Function

    Public Sub ClearPositions() Implements IPositionManager.ClearPositions
        mcolPositions.Clear()
    End Sub

    Public Sub RemovePosition(ByVal oPosition As IPosition) Implements IPositionManager.RemovePosition
        mcolPositions.Remove(oPosition)
    End Sub

    Public Function ContainsPosition(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IPositionManager.ContainsPosition
        Return Position(sSymbol, nSymbolType) IsNot Nothing
    End Function

    Public Function PositionsByType(ByVal nSymbolType As enuSymbolType) As List(Of IPosition) Implements IPositionManager.PositionsByType
        Return mcolPositions.FindAll(Function(p) p.SymbolType = nSymbolType)
    End Function

    Public Sub AddPosition(ByVal oPosition As IPosition) Implements IPositionManager.AddPosition
        oPosition.ManagerID = ID
        mcolPositions.Add(oPosition)
    End Sub

    ''' <summary>The positions that hold a quantity.</summary>
    Public Function NumActive() As Integer Implements IPositionManager.NumActive
        Return mcolPositions.FindAll(Function(p) p.AggregateQuantity <> 0).Count
    End Function

    ''' <summary>The positions with orders working to buy or sell more.</summary>
    Public Function NumPending() As Integer Implements IPositionManager.NumPending
        Return mcolPositions.FindAll(Function(p) p.PendingBuyQuantity <> 0 OrElse p.PendingSellQuantity <> 0).Count
    End Function

    Private Shared Function Value(ByVal oPosition As IPosition, ByVal oDataManager As IDataManager) As Double
        Dim dTime As Date
        Dim dPrice As Double = oPosition.LastPrice
        If oDataManager IsNot Nothing Then
            Dim dQuote As Double = oDataManager.GetRTFieldValue(oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType, enuField.enuFieldLast, True, dTime)
            If dQuote > 0 Then dPrice = dQuote
        End If
        Return oPosition.AggregateQuantity * dPrice * oPosition.PriceFactor
    End Function

    Public Function AllPositionsValue(ByVal oOTUtility As IOTUtility, ByVal oDataManager As IDataManager) As Double Implements IPositionManager.AllPositionsValue
        Return mcolPositions.Sum(Function(p) Value(p, oDataManager))
    End Function

    Public Function LongPositionsValue(ByVal oOTUtility As IOTUtility, ByVal oDataManager As IDataManager) As Double Implements IPositionManager.LongPositionsValue
        Return mcolPositions.Where(Function(p) p.AggregateQuantity > 0).Sum(Function(p) Value(p, oDataManager))
    End Function

    Public Function ShortPositionsValue(ByVal oOTUtility As IOTUtility, ByVal oDataManager As IDataManager) As Double Implements IPositionManager.ShortPositionsValue
        Return mcolPositions.Where(Function(p) p.AggregateQuantity < 0).Sum(Function(p) Value(p, oDataManager))
    End Function

    Public Function GetSymbols(ByRef asSymbols() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements IPositionManager.GetSymbols
        asSymbols = mcolPositions.ConvertAll(Function(p) p.Symbol).ToArray()
        anSymbolTypes = mcolPositions.ConvertAll(Function(p) p.SymbolType).ToArray()
        Return mcolPositions.Count
    End Function

    Default Public Property Position(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType) As IPosition Implements IPositionManager.Position
        Get
            Return mcolPositions.Find(Function(p) String.Equals(p.Symbol, sSymbol, StringComparison.OrdinalIgnoreCase) AndAlso p.SymbolType = nSymbolType)
        End Get
        Set(ByVal value As IPosition)
            Dim oOld As IPosition = Position(sSymbol, nSymbolType)
            If oOld IsNot Nothing Then mcolPositions.Remove(oOld)
            If value IsNot Nothing Then AddPosition(value)
        End Set
    End Property

    Public ReadOnly Property Positions() As List(Of IPosition) Implements IPositionManager.Positions
        Get
            Return New List(Of IPosition)(mcolPositions)
        End Get
    End Property

    Public ReadOnly Property PositionsShortFirst() As List(Of IPosition) Implements IPositionManager.PositionsShortFirst
        Get
            Return mcolPositions.OrderBy(Function(p) If(p.AggregateQuantity < 0, 0, 1)).ToList()
        End Get
    End Property

    Public ReadOnly Property NumPositions() As Integer Implements IPositionManager.NumPositions
        Get
            Return mcolPositions.Count
        End Get
    End Property

    Public ReadOnly Property NumPositionsByType(ByVal nSymbolType As enuSymbolType) As Integer Implements IPositionManager.NumPositionsByType
        Get
            Return PositionsByType(nSymbolType).Count
        End Get
    End Property

    Public Function Clone() As IPositionManager Implements IPositionManager.Clone
        Dim oClone As New CPaperPositionManager
        oClone.CopyProperties(Me)
        Return oClone
    End Function

    Public Sub CopyProperties(ByVal oSource As IPositionManager) Implements IPositionManager.CopyProperties
        ID = oSource.ID : AccountName = oSource.AccountName : Symbol = oSource.Symbol : Country = oSource.Country
        Exchange = oSource.Exchange : SymbolType = oSource.SymbolType : Grouping = oSource.Grouping
        mcolPositions.Clear()
        For Each oPosition As IPosition In oSource.Positions
            mcolPositions.Add(oPosition.Clone())
        Next
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As IPositionManager = TryCast(obj, IPositionManager)
        If oOther Is Nothing Then Return 1
        Return String.Compare(ID, oOther.ID, StringComparison.Ordinal)
    End Function

    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements IPositionManager.ToBinary
        oWriter.Write(ID) : oWriter.Write(AccountName) : oWriter.Write(Symbol) : oWriter.Write(Country) : oWriter.Write(Exchange)
        oWriter.Write(CInt(SymbolType)) : oWriter.Write(Grouping)
        oWriter.Write(mcolPositions.Count)
        For Each oPosition As IPosition In mcolPositions
            oPosition.ToBinary(oWriter)
        Next
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader) Implements IPositionManager.FromBinary
        ID = oReader.ReadString : AccountName = oReader.ReadString : Symbol = oReader.ReadString : Country = oReader.ReadString
        Exchange = oReader.ReadString : SymbolType = CType(oReader.ReadInt32, enuSymbolType) : Grouping = oReader.ReadString
        mcolPositions.Clear()
        For i As Integer = 1 To oReader.ReadInt32
            Dim oPosition As New CPaperPosition
            oPosition.FromBinary(oReader)
            mcolPositions.Add(oPosition)
        Next
    End Sub

End Class
