Imports DravoNo
Imports VTIndi100
Imports VTLanguage100
Imports Xunit

Public Class LanguageFunctionTests

    ''' <summary>
    ''' An empty subclass lets the tests create the data object.
    ''' </summary>
    Private Class TestDP
        Inherits CNSDPBase
    End Class

    Private Shared ReadOnly mafHigh() As Single = {10, 11, 12, 11, 13}
    Private Shared ReadOnly mafLow() As Single = {8, 9, 10, 9, 10}
    Private Shared ReadOnly mafClose() As Single = {9, 10, 11, 10, 12}

    ''' <summary>
    ''' Sets the shared state the language functions read: the bars in _modMain.SymbolData, the
    ''' indicator library, and a cleared failure flag; each test calls it first, since an earlier
    ''' test may have raised the flag.
    ''' </summary>
    Private Shared Sub UseSymbol()
        Dim oDP As New TestDP
        Dim adDate(4) As Date
        For i As Integer = 0 To 4
            adDate(i) = #1/5/2026#.AddDays(i)
        Next
        ' The close series also fills the first price field, and volume is flat at 100.
        oDP.SetBars(adDate, mafClose, mafHigh, mafLow, mafClose, New Single() {100, 100, 100, 100, 100})
        _modMain.SymbolData = oDP
        _modIndicators._Initialize(New CIndicatorLib)
        _modMain._SetVBAFailure(False)
    End Sub

    ''' <summary>
    ''' Reference series computed straight from the library over the same arrays that UseSymbol
    ''' loads.
    ''' </summary>
    Private Shared Function LibraryWillR(ByVal nPeriods As Integer) As Single()
        Dim af() As Single = Nothing
        Assert.True(New CIndicatorLib().indWillR(0, 5, mafHigh, mafLow, mafClose, nPeriods, af))
        Return af
    End Function

    <Fact>
    Public Sub WilliamsPercentR_OnTheSymbolAndOnArrays_IsTheLibrarySeries()
        UseSymbol()
        ' The symbol overload reads the bars from SymbolData and the array overload takes them as
        ' given; both must equal the library's result.
        Assert.Equal(LibraryWillR(3), _modIndicators.WilliamsPercentR(3))
        Assert.Equal(LibraryWillR(3), _modIndicators.WilliamsPercentR(mafHigh, mafLow, mafClose, 3))
        Assert.False(_modMain._GetVBAFailure())
    End Sub

    <Fact>
    Public Sub BollingerBandMiddle_IsTheLibraryMiddleBand()
        UseSymbol()
        Dim afUpper() As Single = Nothing, afMiddle() As Single = Nothing, afBandWidth() As Single = Nothing, afLower() As Single = Nothing
        ' Period 3 and width 2 are the same arguments passed to both BollingerBandMiddle
        ' overloads.
        Assert.True(New CIndicatorLib().indBollingerBands(0, 5, mafClose, 3, 2, afUpper, afMiddle, afBandWidth, afLower))
        Assert.Equal(afMiddle, _modIndicators.BollingerBandMiddle(3, 2))
        Assert.Equal(afMiddle, _modIndicators.BollingerBandMiddle(mafClose, 3, 2))
    End Sub

    <Fact>
    Public Sub ASeriesShorterThanThePeriod_GivesZerosAndRaisesTheFailureFlag()
        UseSymbol()
        ' Six periods over five bars cannot be computed, so the function gives a zero for each bar
        ' and raises the failure flag.
        Assert.Equal(New Single() {0, 0, 0, 0, 0}, _modIndicators.MovingAverage(mafClose, 6, "S"))
        Assert.True(_modMain._GetVBAFailure())
    End Sub

    <Fact>
    Public Sub SDKIndicator_IsCreatedByItsProgIdAndReturnsItsEntryFilterSeries()
        UseSymbol()
        Dim colIndicators As New SortedList
        colIndicators.Add("TB Indicator", "VTIndi100.CWILLR")
        ' Registers each indicator's display name against its ProgId.
        Call New CLanguageLib().InitSDK(colIndicators)
        Dim sCreated As String = Nothing
        ' The replaced factory delegate records which ProgId was asked for and returns a CWILLR
        ' with period 14; TrendBreak(3) still matches the library's period-3 series, so the
        ' function's own argument sets the period used.
        DravoNo.modMain.gdelCreatePlottable = Function(sProgId As String)
                                                  sCreated = sProgId
                                                  Dim oInd As New CWILLR
                                                  oInd.ParameterValue(0) = 14
                                                  Return oInd
                                              End Function
        Assert.Equal(LibraryWillR(3), _modIndicators.TrendBreak(3))
        Assert.Equal("VTIndi100.CWILLR", sCreated)

        ' The second-version money zone functions run the second-version plug-ins.
        colIndicators.Add("Value Line", "VTMoneyZone100.CValueLine")
        ' These entries are added after InitSDK, and the assertions below show that the lookups
        ' still find them; each second-version function asks for the ProgId listed under the name
        ' that ends in 2.
        colIndicators.Add("Value Line 2", "VTMoneyZoneTwo100.CValueLine")
        colIndicators.Add("Money Zone", "VTMoneyZone100.CMoneyZone")
        colIndicators.Add("Money Zone 2", "VTMoneyZoneTwo100.CMoneyZone")
        colIndicators.Add("Volume At Price", "VTMoneyZone100.CVolumeAtPrice")
        colIndicators.Add("Volume At Price 2", "VTMoneyZoneTwo100.CVolumeAtPrice")
        _modIndicators.ValueLine2(1, enuMoneyZoneUnit.enuMoneyZoneUnitIncrements, 5, 5, enuMoneyZoneBoundaries.enuWeekly)
        Assert.Equal("VTMoneyZoneTwo100.CValueLine", sCreated)
        _modIndicators.MoneyZone_Upper2(1, enuMoneyZoneUnit.enuMoneyZoneUnitIncrements, 5, 5, enuMoneyZoneBoundaries.enuWeekly)
        Assert.Equal("VTMoneyZoneTwo100.CMoneyZone", sCreated)
        ' Both money zone bounds come from the same CMoneyZone plug-in.
        _modIndicators.MoneyZone_Lower2(1, enuMoneyZoneUnit.enuMoneyZoneUnitIncrements, 5, 5, enuMoneyZoneBoundaries.enuWeekly)
        Assert.Equal("VTMoneyZoneTwo100.CMoneyZone", sCreated)
        _modIndicators.VolumeAtPrice2(1, enuMoneyZoneUnit.enuMoneyZoneUnitIncrements, 5, 5, enuMoneyZoneBoundaries.enuWeekly)
        Assert.Equal("VTMoneyZoneTwo100.CVolumeAtPrice", sCreated)
    End Sub

End Class
