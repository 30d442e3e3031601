''' <summary>Developing Volume At Price Two (DVAP2): the period's volume so far at each bar's close.</summary>
Public Class CDevelopingVolumeAtPrice
    Inherits VTMoneyZone100.CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(VTMoneyZone100.modMoneyZone.enuMZOutput.enuMZVolumeAtPrice, True, True)
    End Sub
End Class
