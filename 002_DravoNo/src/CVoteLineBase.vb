''' <summary>Base of the vote line an indicator adds its long/short votes to while it plots.</summary>
Public MustInherit Class CVoteLineBase
    Inherits CPlottableBase
    Implements INSVoteLine
End Class
