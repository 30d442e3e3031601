''' <summary>The direction of a signal value.</summary>
Public Module modSignals

    Public Enum enuSigSign
        [Short] = -1
        Neutral = 0
        [Long] = 1
    End Enum

    ''' <summary>Long for a positive signal, Short for a negative one, Neutral for 0.</summary>
    Public Function SigSign(ByVal nSignal As Integer) As enuSigSign
        Return CType(Math.Sign(nSignal), enuSigSign)
    End Function

End Module
