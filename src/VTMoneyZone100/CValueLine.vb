''' <summary>Value Line (VL): the price where most of the last period's volume traded.</summary>
Public Class CValueLine
    Inherits CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(enuMZOutput.enuMZValueLine, False, False)
    End Sub
End Class
