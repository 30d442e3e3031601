''' <summary>Base of the signals object the voting engine reads a system's votes from.</summary>
Public MustInherit Class CVotingSignalsBase
    Inherits CSignalsBase
End Class
