''' <summary>Developing Value Line (DVL): the value line of the period so far.</summary>
Public Class CDevelopingValueLine
    Inherits CMoneyZoneIndicator

    Public Sub New()
        MyBase.New(enuMZOutput.enuMZValueLine, True, False)
    End Sub
End Class
