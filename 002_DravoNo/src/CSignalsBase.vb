Public MustInherit Class CSignalsBase
    Inherits CPlottableBase
End Class
