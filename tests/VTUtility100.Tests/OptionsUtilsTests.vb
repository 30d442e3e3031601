Imports DravoNo
Imports VTUtility100.modOptionsUtils

Public Class OptionsUtilsTests

    <Fact>
    Public Sub AContractsOptionSymbolReadsAsItsShortDescription()
        Dim sSymbol As String = BuildOptionName(False, "ibm", #1/17/2015#, 152.5F)
        Assert.Equal("IBM   150117P00152500", sSymbol)
        Assert.Equal("IBM Jan 17 2015 152.5 Put", OptionContractDescriptionShort(sSymbol, False))
        Assert.Equal("IBM Sat Jan 17 2015 152.5 Put", OptionContractDescriptionShort(sSymbol, True))
        ' A symbol that is not an option's stays as it is.
        Assert.Equal("IBM", OptionContractDescriptionShort("IBM", False))
    End Sub

End Class
