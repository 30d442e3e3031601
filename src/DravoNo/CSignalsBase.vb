''' <summary>
''' Base of the signals a system or trade plan gives a stop or a chart: each signal with its kind
''' (entry long or short, exit), the record it is on, the entry price and the positions it opens,
''' in the order they were given.
''' </summary>
Public MustInherit Class CSignalsBase
    Inherits CPlottableBase

    Public Structure TypeSignal
        Dim nSignal As enuSignals
        Dim nRec As Integer
        Dim fPrice As Single
        Dim aoPositions() As CPositionInfo
    End Structure

    Private ReadOnly mlistSignals As New List(Of TypeSignal)

    Public ReadOnly Property SignalCount() As Integer
        Get
            Return mlistSignals.Count
        End Get
    End Property

    Public ReadOnly Property SignalAt(ByVal nIndex As Integer) As TypeSignal
        Get
            Return mlistSignals(nIndex)
        End Get
    End Property

    Protected Sub StoreSignal(ByVal tSignal As TypeSignal)
        mlistSignals.Add(tSignal)
    End Sub

    ''' <summary>Forgets every signal.</summary>
    Public Overridable Sub Reset()
        mlistSignals.Clear()
    End Sub

End Class
