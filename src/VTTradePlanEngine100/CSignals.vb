''' <summary>
''' The signals that the trade plan chart hands a stop to draw: an entry on the plan's side at the
''' step's start with its entry level and positions, then the exit where the stop ends.
''' </summary>
Friend Class CSignals
    Inherits CSignalsBase

    Friend Sub AddSignal(ByVal nSignal As enuSignals, ByVal fPrice As Single, ByVal nRec As Integer, ByVal aoPositions() As CPositionInfo)
        Dim tSignal As TypeSignal
        tSignal.nSignal = nSignal
        tSignal.fPrice = fPrice
        tSignal.nRec = nRec
        tSignal.aoPositions = aoPositions
        StoreSignal(tSignal)
    End Sub

    Friend Sub AddSignal(ByVal nSignal As enuSignals, ByVal nRec As Integer)
        AddSignal(nSignal, 0, nRec, Nothing)
    End Sub

End Class
