' Stand-in for the SWLive trade server's client API (CSWLiveTradeServerAPI), outside code that
' can't be had here: the trade server that the program sends its trade plans' state to is not in
' the repository. This keeps what it is sent, in this process, as the server would: each trade
' (broker, account and symbol, with the plan state, orders and position last sent) under the ID
' it was given when it was added, until it is recalled.
Imports DravoNo

Public Class CSWLiveTradeServerAPI

    ''' <summary>One transmission: a trade to add (TradeID -1, the ID comes back in TradeID) or to update.</summary>
    Public Class CTransmitArgs
        Public Property Broker() As String
        Public Property AccountName() As String
        Public Property AccountEquity() As Double
        Public Property Add() As Boolean
        Public Property AllOrders() As List(Of IOrder)
        Public Property Symbol() As String
        Public Property Country() As String
        Public Property Exchange() As String
        Public Property SymbolType() As enuSymbolType
        Public Property Periodicity() As enuPeriodicity
        Public Property Compression() As Short
        Public Property TradePlanState() As ITradePlan.TypeTradePlanState
        Public Property TickSize() As Double
        Public Property LastPrice() As Double
        Public Property EventOrder() As IOrder
        Public Property Position() As IPosition
        Public Property TradeID() As Long
    End Class

    Private Shared ReadOnly mcolTrades As New SortedList(Of Long, CTransmitArgs)
    Private Shared mlNextTradeID As Long = 1

    Private ReadOnly mcolCache As New HashSet(Of Long)
    Private mbConnected As Boolean = True

    ''' <summary>The trades the server holds, by ID.</summary>
    Public Shared ReadOnly Property Trades() As SortedList(Of Long, CTransmitArgs)
        Get
            SyncLock mcolTrades
                Return New SortedList(Of Long, CTransmitArgs)(mcolTrades)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Connected() As Boolean
        Get
            Return mbConnected
        End Get
    End Property

    Public Sub Disconnect()
        mbConnected = False
    End Sub

    ''' <summary>Adds a trade (giving it an ID) or replaces the state of a trade the server holds.</summary>
    Public Function TransmitTrade(ByVal oArgs As CTransmitArgs) As Boolean
        If Not mbConnected Then Return False
        SyncLock mcolTrades
            If oArgs.Add Then
                oArgs.TradeID = mlNextTradeID
                mlNextTradeID += 1
            ElseIf Not mcolTrades.ContainsKey(oArgs.TradeID) Then
                Return False
            End If
            mcolTrades(oArgs.TradeID) = oArgs
            mcolCache.Add(oArgs.TradeID)
        End SyncLock
        Return True
    End Function

    ''' <summary>Removes a trade from the server.</summary>
    Public Sub RecallTradePlan(ByVal lTradeID As Long)
        If Not mbConnected Then Exit Sub
        SyncLock mcolTrades
            mcolTrades.Remove(lTradeID)
        End SyncLock
    End Sub

    ''' <summary>Every trade the server holds, in parallel arrays; the count.</summary>
    Public Function GetTrades(ByRef alTrades() As Long, ByRef asBrokers() As String, ByRef asAccounts() As String, ByRef asSymbols() As String, _
                              ByRef asExchanges() As String, ByRef asCountries() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer
        SyncLock mcolTrades
            Dim nCount As Integer = mcolTrades.Count
            ReDim alTrades(nCount - 1)
            ReDim asBrokers(nCount - 1)
            ReDim asAccounts(nCount - 1)
            ReDim asSymbols(nCount - 1)
            ReDim asExchanges(nCount - 1)
            ReDim asCountries(nCount - 1)
            ReDim anSymbolTypes(nCount - 1)
            For i As Integer = 0 To nCount - 1
                Dim oTrade As CTransmitArgs = mcolTrades.Values(i)
                alTrades(i) = mcolTrades.Keys(i)
                asBrokers(i) = oTrade.Broker
                asAccounts(i) = oTrade.AccountName
                asSymbols(i) = oTrade.Symbol
                asExchanges(i) = oTrade.Exchange
                asCountries(i) = oTrade.Country
                anSymbolTypes(i) = oTrade.SymbolType
            Next
            Return nCount
        End SyncLock
    End Function

    ''' <summary>Forgets this client's record that it sent the trade (the server keeps the trade).</summary>
    Public Sub CleanTradeCache(ByVal lTradeID As Long)
        mcolCache.Remove(lTradeID)
    End Sub

End Class
