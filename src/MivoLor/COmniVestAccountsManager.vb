Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' The OmniVest accounts whose orders and positions OmniVest symbol lists show: per account ID,
''' the symbols of its closing orders, of its opening orders and of its open positions, as the
''' OmniVest connection reports them (SetAccount). A symbol is "open" when the account holds a
''' position in it.
''' </summary>
<ComClass(COmniVestAccountsManagerClassId, COmniVestAccountsManagerInterfaceID, COmniVestAccountsManagerEventsID)>
Public Class COmniVestAccountsManager

    Private Class CAccount
        Public atClosingOrders() As tSymbol = {}
        Public atOpeningOrders() As tSymbol = {}
        Public atOpenPositions() As tSymbol = {}
    End Class

    Private ReadOnly mcolAccounts As New Dictionary(Of Integer, CAccount)

    ''' <summary>Takes what the OmniVest connection reports for one account, replacing what it held.</summary>
    Public Sub SetAccount(ByVal nAccountID As Integer, ByVal atClosingOrders() As tSymbol, ByVal atOpeningOrders() As tSymbol, ByVal atOpenPositions() As tSymbol)
        Dim oAccount As New CAccount
        oAccount.atClosingOrders = If(atClosingOrders, New tSymbol() {})
        oAccount.atOpeningOrders = If(atOpeningOrders, New tSymbol() {})
        oAccount.atOpenPositions = If(atOpenPositions, New tSymbol() {})
        SyncLock mcolAccounts
            mcolAccounts(nAccountID) = oAccount
        End SyncLock
    End Sub

    Public Function GetClosingOrdersSymbols(ByVal nAccountID As Integer, ByRef atSymbols() As tSymbol, ByRef asOrderIDs() As String,
                                            ByRef abIsSymbolOpen() As Boolean, ByRef afQuantities() As Single) As Integer
        Return GetSymbols(nAccountID, Function(o) o.atClosingOrders, atSymbols, abIsSymbolOpen)
    End Function

    Public Function GetOpeningOrdersSymbols(ByVal nAccountID As Integer, ByRef atSymbols() As tSymbol, ByRef asOrderIDs() As String,
                                            ByRef abIsSymbolOpen() As Boolean, ByRef afQuantities() As Single) As Integer
        Return GetSymbols(nAccountID, Function(o) o.atOpeningOrders, atSymbols, abIsSymbolOpen)
    End Function

    Public Function GetOpenPositionsSymbols(ByVal nAccountID As Integer, ByRef atSymbols() As tSymbol, ByRef asOrderIDs() As String,
                                            ByRef abIsSymbolOpen() As Boolean, ByRef afQuantities() As Single) As Integer
        Return GetSymbols(nAccountID, Function(o) o.atOpenPositions, atSymbols, abIsSymbolOpen)
    End Function

    ''' <summary>The symbols of one kind of the account, with whether the account holds a position in each; their number.</summary>
    Private Function GetSymbols(ByVal nAccountID As Integer, ByVal fnKind As Func(Of CAccount, tSymbol()), ByRef atSymbols() As tSymbol, ByRef abIsSymbolOpen() As Boolean) As Integer
        Dim oAccount As CAccount = Nothing
        SyncLock mcolAccounts
            If Not mcolAccounts.TryGetValue(nAccountID, oAccount) Then oAccount = New CAccount
        End SyncLock
        atSymbols = CType(fnKind(oAccount).Clone, tSymbol())
        ReDim abIsSymbolOpen(atSymbols.Length - 1)
        For i As Integer = 0 To atSymbols.Length - 1
            Dim sSymbol As String = atSymbols(i).sSymbol
            abIsSymbolOpen(i) = Array.Exists(oAccount.atOpenPositions, Function(t) String.Equals(t.sSymbol, sSymbol, StringComparison.OrdinalIgnoreCase))
        Next
        Return atSymbols.Length
    End Function

End Class
