''' <summary>Value Line Two (VL2): the price where most of the profiled periods' volume traded.</summary>
Public Class CValueLine
    Inherits VTMoneyZone100.CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(VTMoneyZone100.modMoneyZone.enuMZOutput.enuMZValueLine, False, True)
    End Sub
End Class
