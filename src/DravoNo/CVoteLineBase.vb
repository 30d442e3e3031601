''' <summary>Base of the vote line an indicator adds its long/short votes to while it plots.</summary>
Public MustInherit Class CVoteLineBase
    Inherits CPlottableBase
    Implements INSVoteLine

    Private ReadOnly mcolVotes As New Dictionary(Of Integer, Integer)

    ''' <summary>Adds a vote on record nRec: above 0 for long, below 0 for short.</summary>
    Public Overridable Sub AddVote(ByVal nRec As Integer, ByVal nVote As Integer)
        SyncLock mcolVotes
            mcolVotes(nRec) = Vote(nRec) + nVote
        End SyncLock
    End Sub

    ''' <summary>The sum of the votes on record nRec (0 when it has none).</summary>
    Public Overridable ReadOnly Property Vote(ByVal nRec As Integer) As Integer
        Get
            Dim nVote As Integer
            SyncLock mcolVotes
                mcolVotes.TryGetValue(nRec, nVote)
            End SyncLock
            Return nVote
        End Get
    End Property

End Class
