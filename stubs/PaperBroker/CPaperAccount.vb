' Stand-in for a broker's account objects (DravoNo.IAccount, IAccountCollection) in the paper broker (see CPaperBrokerClient).
Imports System.IO

''' <summary>One paper account: its cash, equity and buying power, and its cash transactions.</summary>
Public Class CPaperAccount
    Implements IAccount

    Private ReadOnly mcolTransactions As New List(Of IAccount.TypeAccountTransaction)

    Public Property AccountName As String = String.Empty Implements IAccount.AccountName
    Public Property AccountNumber As String = String.Empty Implements IAccount.AccountNumber
    Public Property AccountType As IAccount.enuAccountType Implements IAccount.AccountType
    Public Property DefaultAccount As Boolean Implements IAccount.DefaultAccount
    Public Property Bank As String = String.Empty Implements IAccount.Bank
    Public Property Branch As String = String.Empty Implements IAccount.Branch
    Public Property DayTradingBuyingPower As Double Implements IAccount.DayTradingBuyingPower
    Public Property DayTradingBuyingPowerSOD As Double Implements IAccount.DayTradingBuyingPowerSOD
    Public Property StockBuyingPower As Double Implements IAccount.StockBuyingPower
    Public Property StockBuyingPowerSOD As Double Implements IAccount.StockBuyingPowerSOD
    Public Property OptionBuyingPower As Double Implements IAccount.OptionBuyingPower
    Public Property OptionBuyingPowerSOD As Double Implements IAccount.OptionBuyingPowerSOD
    Public Property Credit As Double Implements IAccount.Credit
    Public Property CurrentBP As Double Implements IAccount.CurrentBP
    Public Property CurrentCash As Double Implements IAccount.CurrentCash
    Public Property CurrentEquity As Double Implements IAccount.CurrentEquity
    Public Property FundsForWithdrawal As Double Implements IAccount.FundsForWithdrawal
    Public Property LongPositionsValue As Double Implements IAccount.LongPositionsValue
    Public Property ShortPositionsValue As Double Implements IAccount.ShortPositionsValue
    Public Property LongStocksPositionsValue As Double Implements IAccount.LongStocksPositionsValue
    Public Property LongOptionsPositionsValue As Double Implements IAccount.LongOptionsPositionsValue
    Public Property ShortOptionsPositionsValue As Double Implements IAccount.ShortOptionsPositionsValue
    Public Property ShortStocksPositionsValue As Double Implements IAccount.ShortStocksPositionsValue
    Public Property TotalPositionsValue As Double Implements IAccount.TotalPositionsValue
    Public Property CurrentExcess As Double Implements IAccount.CurrentExcess
    Public Property CustomerInfo As String = String.Empty Implements IAccount.CustomerInfo
    Public Property ExchangeRate As Double = 1 Implements IAccount.ExchangeRate
    Public Property Loaded As Boolean Implements IAccount.Loaded
    Public Property RealizedPL As Double Implements IAccount.RealizedPL
    Public Property UnrealizedPL As Double Implements IAccount.UnrealizedPL
    Public Property RequireNotificationConfirmation As Boolean Implements IAccount.RequireNotificationConfirmation
    Public Property Margin As Double Implements IAccount.Margin
    Public Property MarginBalance As Double Implements IAccount.MarginBalance
    Public Property MorningBP As Double Implements IAccount.MorningBP
    Public Property MorningCash As Double Implements IAccount.MorningCash
    Public Property MorningEquity As Double Implements IAccount.MorningEquity
    Public Property MorningExcess As Double Implements IAccount.MorningExcess
    Public Property MorningOvernightBP As Double Implements IAccount.MorningOvernightBP
    Public Property OpeningBalance As Double Implements IAccount.OpeningBalance
    Public Property QuantityToday As Single Implements IAccount.QuantityToday
    Public Property TaxType As IAccount.enuTaxType Implements IAccount.TaxType
    Public Property TradesToday As Integer Implements IAccount.TradesToday
    Public Property PermedForEquities As Boolean Implements IAccount.PermedForEquities
    Public Property PermedForFutures As Boolean Implements IAccount.PermedForFutures
    Public Property PermedForForex As Boolean Implements IAccount.PermedForForex
    Public Property PermedForOptions As Boolean Implements IAccount.PermedForOptions
    Public Property Commissions As ICommissions Implements IAccount.Commissions
    Public Sub AddTransaction(ByVal dTransDate As Date, ByVal nTransType As IAccount.enuTransactionType, ByVal dAmount As Double, ByVal sMemo As String) Implements IAccount.AddTransaction
        Dim tTransaction As IAccount.TypeAccountTransaction
        tTransaction.dTransDate = dTransDate
        tTransaction.nTransType = nTransType
        tTransaction.dAmount = dAmount
        tTransaction.sMemo = sMemo
        mcolTransactions.Add(tTransaction)
    End Sub

    Public Sub EditTransaction(ByVal nTransactionNumber As Integer, ByVal dTransDate As Date, ByVal nTransType As IAccount.enuTransactionType, ByVal dAmount As Double, ByVal sMemo As String) Implements IAccount.EditTransaction
        Dim tTransaction As IAccount.TypeAccountTransaction
        tTransaction.dTransDate = dTransDate
        tTransaction.nTransType = nTransType
        tTransaction.dAmount = dAmount
        tTransaction.sMemo = sMemo
        mcolTransactions(nTransactionNumber) = tTransaction
    End Sub

    Public Sub DeleteTransaction(ByVal nTransactionNumber As Integer) Implements IAccount.DeleteTransaction
        mcolTransactions.RemoveAt(nTransactionNumber)
    End Sub

    Public Sub ClearTransactions() Implements IAccount.ClearTransactions
        mcolTransactions.Clear()
    End Sub

    Public ReadOnly Property NumTransactions() As Integer Implements IAccount.NumTransactions
        Get
            Return mcolTransactions.Count
        End Get
    End Property

    Default Public ReadOnly Property Transaction(ByVal nIndex As Integer) As IAccount.TypeAccountTransaction Implements IAccount.Transaction
        Get
            Return mcolTransactions(nIndex)
        End Get
    End Property

    Public ReadOnly Property Transactions() As IAccount.TypeAccountTransaction() Implements IAccount.Transactions
        Get
            Return mcolTransactions.ToArray()
        End Get
    End Property

    ''' <summary>Books a fill's cash (negative for a purchase) and brings cash, equity and buying power up to date with the positions' value.</summary>
    Public Sub ApplyCash(ByVal dAmount As Double, ByVal dLongValue As Double, ByVal dShortValue As Double)
        CurrentCash += dAmount
        LongPositionsValue = dLongValue
        LongStocksPositionsValue = dLongValue
        ShortPositionsValue = dShortValue
        ShortStocksPositionsValue = dShortValue
        TotalPositionsValue = dLongValue + dShortValue
        CurrentEquity = CurrentCash + TotalPositionsValue
        CurrentBP = CurrentEquity * Math.Max(Margin, 1) - dLongValue + dShortValue
        StockBuyingPower = CurrentBP
        DayTradingBuyingPower = CurrentBP
        OptionBuyingPower = Math.Max(CurrentCash, 0)
        TradesToday += 1
    End Sub

    Public Function Clone() As IAccount Implements IAccount.Clone
        Dim oClone As New CPaperAccount
        oClone.CopyProperties(Me)
        Return oClone
    End Function

    Public Sub CopyProperties(ByVal oAccountSource As IAccount) Implements IAccount.CopyProperties
        For Each oProperty As Reflection.PropertyInfo In GetType(IAccount).GetProperties()
            If oProperty.CanRead AndAlso oProperty.CanWrite Then oProperty.SetValue(Me, oProperty.GetValue(oAccountSource, Nothing), Nothing)
        Next
        mcolTransactions.Clear()
        mcolTransactions.AddRange(oAccountSource.Transactions)
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim oOther As IAccount = TryCast(obj, IAccount)
        If oOther Is Nothing Then Return 1
        Return String.Compare(AccountName, oOther.AccountName, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements IAccount.ToBinary
        oWriter.Write(AccountName) : oWriter.Write(AccountNumber) : oWriter.Write(DefaultAccount)
        oWriter.Write(OpeningBalance) : oWriter.Write(CurrentCash) : oWriter.Write(CurrentEquity) : oWriter.Write(CurrentBP) : oWriter.Write(Margin)
        oWriter.Write(mcolTransactions.Count)
        For Each t As IAccount.TypeAccountTransaction In mcolTransactions
            oWriter.Write(t.dTransDate.Ticks) : oWriter.Write(CInt(t.nTransType)) : oWriter.Write(t.dAmount) : oWriter.Write(If(t.sMemo, String.Empty))
        Next
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader) Implements IAccount.FromBinary
        AccountName = oReader.ReadString : AccountNumber = oReader.ReadString : DefaultAccount = oReader.ReadBoolean
        OpeningBalance = oReader.ReadDouble : CurrentCash = oReader.ReadDouble : CurrentEquity = oReader.ReadDouble : CurrentBP = oReader.ReadDouble : Margin = oReader.ReadDouble
        mcolTransactions.Clear()
        For i As Integer = 1 To oReader.ReadInt32
            AddTransaction(New Date(oReader.ReadInt64), CType(oReader.ReadInt32, IAccount.enuTransactionType), oReader.ReadDouble, oReader.ReadString)
        Next
        StockBuyingPower = CurrentBP
        DayTradingBuyingPower = CurrentBP
        Loaded = True
    End Sub

End Class

''' <summary>The paper broker's accounts by name, one of them the default.</summary>
Public Class CPaperAccountCollection
    Implements IAccountCollection

    Private ReadOnly mcolAccounts As New List(Of IAccount)

    Public Sub ClearAccounts() Implements IAccountCollection.ClearAccounts
        mcolAccounts.Clear()
    End Sub

    Public Sub RemoveAccount(ByVal sAccountName As String) Implements IAccountCollection.RemoveAccount
        mcolAccounts.RemoveAll(Function(a) String.Equals(a.AccountName, sAccountName, StringComparison.OrdinalIgnoreCase))
    End Sub

    Public Function ContainsAccount(ByVal sAccountName As String) As Boolean Implements IAccountCollection.ContainsAccount
        Return Account(sAccountName) IsNot Nothing
    End Function

    Public Sub AddAccount(ByVal sAccountName As String, ByVal oAccount As IAccount) Implements IAccountCollection.AddAccount
        RemoveAccount(sAccountName)
        mcolAccounts.Add(oAccount)
    End Sub

    Public Function GetAccountNames(ByRef asAccountNames() As String) As Integer Implements IAccountCollection.GetAccountNames
        asAccountNames = mcolAccounts.ConvertAll(Function(a) a.AccountName).ToArray()
        Return asAccountNames.Length
    End Function

    ''' <summary>Makes the named account the default one; False when there is no such account.</summary>
    Public Function SetDefaultAccount(ByVal sAccountName As String) As Boolean Implements IAccountCollection.SetDefaultAccount
        If Not ContainsAccount(sAccountName) Then Return False
        For Each oAccount As IAccount In mcolAccounts
            oAccount.DefaultAccount = String.Equals(oAccount.AccountName, sAccountName, StringComparison.OrdinalIgnoreCase)
        Next
        Return True
    End Function

    Default Public Property Account(ByVal sAccountName As String) As IAccount Implements IAccountCollection.Account
        Get
            Return mcolAccounts.Find(Function(a) String.Equals(a.AccountName, sAccountName, StringComparison.OrdinalIgnoreCase))
        End Get
        Set(ByVal value As IAccount)
            AddAccount(sAccountName, value)
        End Set
    End Property

    ''' <summary>The account marked default, else the first one.</summary>
    Public ReadOnly Property DefaultAccount() As IAccount Implements IAccountCollection.DefaultAccount
        Get
            Dim oAccount As IAccount = mcolAccounts.Find(Function(a) a.DefaultAccount)
            If oAccount Is Nothing AndAlso mcolAccounts.Count > 0 Then oAccount = mcolAccounts(0)
            Return oAccount
        End Get
    End Property

    Public ReadOnly Property Accounts() As List(Of IAccount) Implements IAccountCollection.Accounts
        Get
            Return New List(Of IAccount)(mcolAccounts)
        End Get
    End Property

    Public ReadOnly Property NumAccounts() As Integer Implements IAccountCollection.NumAccounts
        Get
            Return mcolAccounts.Count
        End Get
    End Property

End Class
