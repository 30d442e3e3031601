Imports VTUtility100

Public Class MathUtilsTests

    <Fact>
    Public Sub ComparesWithTheDefaultPrecisionWhenNoneIsGiven()
        Assert.Equal(0, CompareDoubles(1.0, 1.000001))
        Assert.Equal(-1, CompareDoubles(1.0, 1.0001))
        Assert.Equal(0, CompareDoubleToSingle(0.1, 0.1F))
        Assert.Equal(1, CompareSingles(0.5F, 0))
        Assert.Equal(0, CompareSingles(0.0F, 0))
    End Sub

    <Fact>
    Public Sub PricesWithinACentAreEqual()
        Assert.Equal(0, ComparePrices(10.004F, 10.0F))
        Assert.Equal(1, ComparePrices(10.02F, 10.0F))
        Assert.Equal(0, CompareSinglesPct(100.0F, 105.5F, 0.05F))
        Assert.Equal(2, NumDecimals(1.25))
        Assert.Equal(1, NumDecimals(1.1F))
        Assert.Equal(2, NumDecimals(1.15))
    End Sub

End Class
