''' <summary>Volume At Price Two (VAP2): the profiled periods' volume at the price of each bar's close.</summary>
Public Class CVolumeAtPrice
    Inherits VTMoneyZone100.CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(VTMoneyZone100.modMoneyZone.enuMZOutput.enuMZVolumeAtPrice, False, True)
    End Sub
End Class
