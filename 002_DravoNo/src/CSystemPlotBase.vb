Public MustInherit Class CSystemPlotBase
    Inherits CPlottableBase
End Class
