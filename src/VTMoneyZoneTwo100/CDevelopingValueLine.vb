''' <summary>Developing Value Line Two (DVL2): the value line of the period so far.</summary>
Public Class CDevelopingValueLine
    Inherits VTMoneyZone100.CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(VTMoneyZone100.modMoneyZone.enuMZOutput.enuMZValueLine, True, True)
    End Sub
End Class
