''' <summary>Volume At Price (VAP): the last period's volume at the price of each bar's close.</summary>
Public Class CVolumeAtPrice
    Inherits CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(enuMZOutput.enuMZVolumeAtPrice, False, False)
    End Sub
End Class
