''' <summary>Developing Money Zone Two (DMZ_Upper2, DMZ_Lower2): the money zone of the period so far.</summary>
Public Class CDevelopingMoneyZone
    Inherits VTMoneyZone100.CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(VTMoneyZone100.modMoneyZone.enuMZOutput.enuMZMoneyZone, True, True)
    End Sub
End Class
