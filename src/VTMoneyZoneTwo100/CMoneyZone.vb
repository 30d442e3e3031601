''' <summary>Money Zone Two (MZ_Upper2, MZ_Lower2): the band holding the Value Area % of the profiled periods' volume.</summary>
Public Class CMoneyZone
    Inherits VTMoneyZone100.CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(VTMoneyZone100.modMoneyZone.enuMZOutput.enuMZMoneyZone, False, True)
    End Sub
End Class
