Imports DravoNo

''' <summary>The broker clients the brokerage trades through, by broker name.</summary>
Public Class CBrokerClientCollection
    Implements IBrokerClientCollection

    ''' <summary>
    ''' Keys ignore case by ordinal comparison, so "paper broker" and "Paper Broker" name one
    ''' client.
    ''' </summary>
    Private ReadOnly mcolClients As New Dictionary(Of String, IBrokerClient)(StringComparer.OrdinalIgnoreCase)

    Public Sub ClearClients() Implements IBrokerClientCollection.ClearClients
        mcolClients.Clear()
    End Sub

    Public Sub RemoveClient(ByVal sBrokerName As String) Implements IBrokerClientCollection.RemoveClient
        mcolClients.Remove(sBrokerName)
    End Sub

    Public Function ContainsClient(ByVal sBrokerName As String) As Boolean Implements IBrokerClientCollection.ContainsClient
        ' The null check comes first because a dictionary lookup with a null key throws; an
        ' unknown name gives False.
        Return sBrokerName IsNot Nothing AndAlso mcolClients.ContainsKey(sBrokerName)
    End Function

    Public Sub AddClient(ByVal sBrokerName As String, ByVal oBrokerClient As IBrokerClient) Implements IBrokerClientCollection.AddClient
        ' Assigning through the indexer replaces a client already under that name instead of
        ' throwing, as Dictionary.Add would.
        mcolClients(sBrokerName) = oBrokerClient
    End Sub

    Default Public Property Client(ByVal sBrokerName As String) As IBrokerClient Implements IBrokerClientCollection.Client
        Get
            ' An unknown name throws KeyNotFoundException, so callers check ContainsClient first,
            ' as CBrokerManager.DefaultBroker does.
            Return mcolClients(sBrokerName)
        End Get
        Set(ByVal value As IBrokerClient)
            mcolClients(sBrokerName) = value
        End Set
    End Property

    Public ReadOnly Property Clients() As IBrokerClient() Implements IBrokerClientCollection.Clients
        Get
            ' The array is a copy, so callers may clear the collection while walking it, as
            ' CBrokerManager.Shutdown does.
            Return mcolClients.Values.ToArray()
        End Get
    End Property

    Public ReadOnly Property NumClients() As Integer Implements IBrokerClientCollection.NumClients
        Get
            Return mcolClients.Count
        End Get
    End Property

End Class
