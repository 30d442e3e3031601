Public MustInherit Class CPlottableBase
    Implements INSPlottable
End Class
