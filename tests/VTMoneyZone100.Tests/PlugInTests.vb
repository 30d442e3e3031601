Imports DravoNo
Imports Xunit

''' <summary>
''' Creates the money-zone indicator by its ProgId, sets the parameters the language would pass, and
''' checks that the bands match the ones computed directly.
''' </summary>
Public Class PlugInTests

    ''' <summary>
    ''' A subclass that adds nothing, giving the test a concrete type of bar container to create.
    ''' </summary>
    Friend Class CBars
        Inherits CNSDPBase
    End Class

    ''' <summary>A CNSDPBase holding MoneyZoneTests' four daily bars.</summary>
    Friend Shared Function Bars() As CNSDPBase
        Dim oDP As New CBars
        ' The arrays go in as date, open, high, low, close and volume, with the closes standing in
        ' for the opens.
        oDP.SetBars(MoneyZoneTests.adDate, MoneyZoneTests.afClose, MoneyZoneTests.afHigh, MoneyZoneTests.afLow, MoneyZoneTests.afClose, MoneyZoneTests.afVolume)
        Return oDP
    End Function

    ''' <summary>Like the program's: the ProgId's first part names the library's assembly.</summary>
    Friend Shared Function CreatePlottable(ByVal sProgId As String) As CPlottableBase
        ' For "VTMoneyZone100.CMoneyZone", the text before the first dot, "VTMoneyZone100", is the
        ' assembly name and the whole ProgId is the type name. A ProgId with no dot makes IndexOf
        ' return −1, and Substring then throws.
        Return DirectCast(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CPlottableBase)
    End Function

    <Fact>
    Public Sub MoneyZoneCreatedByProgIdGivesItsBandsAsTheLanguageAsksForThem()
        modMain.gdelCreatePlottable = AddressOf CreatePlottable

        ' As VTLanguage100's MZ_Upper/MZ_Lower: {fSize, nUnit, nLookbackEOD, nLookbackRT, 1}.
        Dim afParam() As Single = {1, enuMoneyZoneUnit.enuMoneyZoneUnitPointsPerIncrement, 2, 2, 1}
        Dim oIndicator As CIndicatorBase = modMain.gdelCreatePlottable("VTMoneyZone100.CMoneyZone")
        ' The indicator exposes exactly the five parameters that the language passes.
        Assert.Equal(afParam.Length, oIndicator.NumParameters)
        For i As Integer = 0 To oIndicator.NumParameters - 1
            oIndicator.ParameterValue(i) = afParam(i)
        Next

        Dim afUpper() As Single = Nothing, afLower() As Single = Nothing, bSeperateArrays As Boolean
        ' Passing Nothing as the second argument still lets the indicator compute from the bars
        ' alone.
        Assert.True(oIndicator.GetEntryFilterData(Bars(), Nothing, afUpper, afLower, bSeperateArrays))
        ' Upper and lower bands come back in two separate arrays. Their values match
        ' MoneyZoneTests' direct calculation: zero for the first period's bars, and 11 to 14 for
        ' the second period's.
        Assert.True(bSeperateArrays)
        Assert.Equal(New Single() {0, 0, 14, 14}, afUpper)
        Assert.Equal(New Single() {0, 0, 11, 11}, afLower)
    End Sub

End Class
