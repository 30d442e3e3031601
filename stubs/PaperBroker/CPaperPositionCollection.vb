' Stand-in for a broker's position lists (DravoNo.IPositionCollection, IPositionHistCollection) in the paper broker (see CPaperBrokerClient).

''' <summary>The paper broker's open (or closed) positions: one manager for each account and underlyer.</summary>
Public Class CPaperPositionCollection
    Implements IPositionCollection, IPositionHistCollection

    Private ReadOnly mcolManagers As New List(Of IPositionManager)

    Private Function Managers() As List(Of IPositionManager)
        SyncLock mcolManagers
            Return New List(Of IPositionManager)(mcolManagers)
        End SyncLock
    End Function

    Public Sub ClearPositions() Implements IPositionCollection.ClearPositions, IPositionHistCollection.ClearPositions
        SyncLock mcolManagers
            mcolManagers.Clear()
        End SyncLock
    End Sub

    Public Sub RemovePosition(ByVal oPosition As IPositionManager) Implements IPositionCollection.RemovePosition, IPositionHistCollection.RemovePosition
        SyncLock mcolManagers
            mcolManagers.Remove(oPosition)
        End SyncLock
    End Sub

    Public Function ContainsPosition(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IPositionCollection.ContainsPosition
        Return ContainsPosition(CPaperPositionManager.MakeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType))
    End Function

    Public Function ContainsPosition(ByVal sID As String) As Boolean Implements IPositionCollection.ContainsPosition, IPositionHistCollection.ContainsPosition
        Return Position(sID) IsNot Nothing
    End Function

    Public Function PositionsByAccount(ByVal sAccountName As String) As List(Of IPositionManager) Implements IPositionCollection.PositionsByAccount, IPositionHistCollection.PositionsByAccount
        Return Managers.FindAll(Function(m) String.Equals(m.AccountName, sAccountName, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Sub AddPosition(ByVal oPosition As IPositionManager) Implements IPositionCollection.AddPosition, IPositionHistCollection.AddPosition
        SyncLock mcolManagers
            mcolManagers.RemoveAll(Function(m) m.ID = oPosition.ID)
            mcolManagers.Add(oPosition)
        End SyncLock
    End Sub

    Public Function NumActive(ByVal sAccountName As String) As Integer Implements IPositionCollection.NumActive
        Return PositionsByAccount(sAccountName).Sum(Function(m) m.NumActive)
    End Function

    Public Function NumPending(ByVal sAccountName As String) As Integer Implements IPositionCollection.NumPending
        Return PositionsByAccount(sAccountName).Sum(Function(m) m.NumPending)
    End Function

    Public Function GetSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements IPositionCollection.GetSymbols, IPositionHistCollection.GetSymbols
        Dim colManagers As List(Of IPositionManager) = PositionsByAccount(sAccountName)
        asSymbols = colManagers.ConvertAll(Function(m) m.Symbol).ToArray()
        asCountries = colManagers.ConvertAll(Function(m) m.Country).ToArray()
        asExchanges = colManagers.ConvertAll(Function(m) m.Exchange).ToArray()
        anSymbolTypes = colManagers.ConvertAll(Function(m) m.SymbolType).ToArray()
        Return colManagers.Count
    End Function

    ''' <summary>The account's positions in the underlyer; Nothing when it holds none.</summary>
    Default Public Property Position(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IPositionManager Implements IPositionCollection.Position
        Get
            Return Position(CPaperPositionManager.MakeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType))
        End Get
        Set(ByVal value As IPositionManager)
            Position(CPaperPositionManager.MakeID(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)) = value
        End Set
    End Property

    Default Public Property Position(ByVal sID As String) As IPositionManager Implements IPositionCollection.Position, IPositionHistCollection.Position
        Get
            Return Managers.Find(Function(m) String.Equals(m.ID, sID, StringComparison.OrdinalIgnoreCase))
        End Get
        Set(ByVal value As IPositionManager)
            SyncLock mcolManagers
                mcolManagers.RemoveAll(Function(m) String.Equals(m.ID, sID, StringComparison.OrdinalIgnoreCase))
                If value IsNot Nothing Then mcolManagers.Add(value)
            End SyncLock
        End Set
    End Property

    Public ReadOnly Property Positions() As List(Of IPositionManager) Implements IPositionCollection.Positions, IPositionHistCollection.Positions
        Get
            Return Managers()
        End Get
    End Property

    Public ReadOnly Property SubPositions() As List(Of IPosition) Implements IPositionCollection.SubPositions, IPositionHistCollection.SubPositions
        Get
            Return Managers.SelectMany(Function(m) m.Positions).ToList()
        End Get
    End Property

    Public ReadOnly Property SubPositionsVB6() As IPosition() Implements IPositionCollection.SubPositionsVB6, IPositionHistCollection.SubPositionsVB6
        Get
            Return SubPositions.ToArray()
        End Get
    End Property

    Public ReadOnly Property SubPositionsByAccount(ByVal sAccountName As String) As List(Of IPosition) Implements IPositionCollection.SubPositionsByAccount, IPositionHistCollection.SubPositionsByAccount
        Get
            Return PositionsByAccount(sAccountName).SelectMany(Function(m) m.Positions).ToList()
        End Get
    End Property

    Public ReadOnly Property SubPositionsByAccountVB6(ByVal sAccountName As String) As IPosition() Implements IPositionCollection.SubPositionsByAccountVB6, IPositionHistCollection.SubPositionsByAccountVB6
        Get
            Return SubPositionsByAccount(sAccountName).ToArray()
        End Get
    End Property

    Public ReadOnly Property SubPositionsByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As List(Of IPosition) Implements IPositionHistCollection.SubPositionsByUnderlyer
        Get
            Return SubPositionsByAccount(sAccountName).FindAll(Function(p) String.Equals(p.UnderlyerSymbol, sSymbol, StringComparison.OrdinalIgnoreCase) AndAlso _
                String.Equals(p.UnderlyerCountry, sCountry, StringComparison.OrdinalIgnoreCase) AndAlso String.Equals(p.UnderlyerExchange, sExchange, StringComparison.OrdinalIgnoreCase) AndAlso _
                p.UnderlyerSymbolType = nSymbolType)
        End Get
    End Property

    Public ReadOnly Property SubPositionsByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date) As List(Of IPosition) Implements IPositionHistCollection.SubPositionsByUnderlyer
        Get
            Return SubPositionsByUnderlyer(sAccountName, sSymbol, sCountry, sExchange, nSymbolType).FindAll(Function(p) p.ExitDate >= dStartDate)
        End Get
    End Property

    Public ReadOnly Property NumPositions() As Integer Implements IPositionCollection.NumPositions, IPositionHistCollection.NumPositions
        Get
            Return Managers.Count
        End Get
    End Property

    Public ReadOnly Property NumPositionsByAccount(ByVal sAccountName As String) As Integer Implements IPositionCollection.NumPositionsByAccount, IPositionHistCollection.NumPositionsByAccount
        Get
            Return PositionsByAccount(sAccountName).Count
        End Get
    End Property

End Class
