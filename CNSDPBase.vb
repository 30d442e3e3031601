Public MustInherit Class CNSDPBase
    Public MustOverride ReadOnly Property Periodicity() As enuPeriodicity
    Public MustOverride ReadOnly Property Compression() As Short
End Class
