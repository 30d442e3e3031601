''' <summary>Money Zone (MZ_Upper, MZ_Lower): the band holding most of the last period's volume.</summary>
Public Class CMoneyZone
    Inherits CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(enuMZOutput.enuMZMoneyZone, False, False)
    End Sub
End Class
