''' <summary>Developing Volume At Price (DVAP): the period's volume so far at each bar's close.</summary>
Public Class CDevelopingVolumeAtPrice
    Inherits CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(enuMZOutput.enuMZVolumeAtPrice, True, False)
    End Sub
End Class
