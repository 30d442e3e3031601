Public MustInherit Class CStopBase
    Inherits CPlottableBase
End Class
