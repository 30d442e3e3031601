''' <summary>Developing Money Zone (DMZ_Upper, DMZ_Lower): the money zone of the period so far.</summary>
Public Class CDevelopingMoneyZone
    Inherits CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(enuMZOutput.enuMZMoneyZone, True, False)
    End Sub
End Class
