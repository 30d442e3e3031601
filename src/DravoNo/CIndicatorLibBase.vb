''' <summary>
''' The indicator library: each ind… function calculates one indicator over the records nStart to
''' nEnd of its input arrays into its output arrays and returns False when it cannot. The library
''' that computes them (VTIndi100.CIndicatorLib) inherits this class.
''' </summary>
Public MustInherit Class CIndicatorLibBase
    Implements INSIndicatorLib

    ''' <summary>
    ''' Each member has an explicit number, so inserting or reordering members leaves existing
    ''' values unchanged. indMarketBreadth receives one of these as nIndicator to pick its series.
    ''' </summary>
    Public Enum enuMarketBreadthIndicator
        AdvanceDeclineLine = 0
        OverMA50 = 1
        OverMA150 = 2
        OverMA200 = 3
        CombinedHighLowRatio2Week = 4
        CombinedHighLowRatio4Week = 5
        ArmsIndex = 6
        BullishPercent = 7
        MarketBreadthMCO = 8
        MarketBreadthMSI = 9
        MarketBreadthPCRE = 10
        MarketBreadthPCRI = 11
        MarketBreadthPCRT = 12
        MarketBreadthVIX = 13
    End Enum

    ''' <summary>
    ''' Its one member, undefined = 0, is also the value an unassigned variable of this type holds.
    ''' A caller that never sets an exchange therefore passes undefined to indMarketBreadth.
    ''' </summary>
    Public Enum enuMarketBreadthExchange
        undefined = 0
    End Enum

    ''' <summary>
    ''' Single-input transforms like this one take the range first, then the input array, then the
    ''' output array. Output arrays are ByRef, so callers must pass a variable: with a property or
    ''' expression argument, VB passes a temporary, and any array the override assigns is lost.
    ''' </summary>
    Public MustOverride Function indACoSine(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' Takes lIndex and lData where most functions name a start and an end. It fills four outputs
    ''' in the order afAdxTr, afAdxSum, afAverageDirectionalMovementIndex, afAdxRating, so a caller
    ''' must supply all four variables even if it wants only one.
    ''' </summary>
    Public MustOverride Function indADX(ByVal lIndex As Integer, ByVal lData As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afAdxTr() As Single, ByRef afAdxSum() As Single, ByRef afAverageDirectionalMovementIndex() As Single, ByRef afAdxRating() As Single) As Boolean
    Public MustOverride Function indASine(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indATan(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' The two inputs, afData1 then afData2, are both Single(), so passing them in swapped order
    ''' still compiles without complaint.
    ''' </summary>
    Public MustOverride Function indATan2(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData1() As Single, ByRef afData2() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indAbsoluteValue(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' Here and in indChaikinOsc, volume comes after the three price arrays. indChaikinMoneyFlow
    ''' instead puts nPeriods before all four arrays, so positional calls must follow each signature
    ''' exactly.
    ''' </summary>
    Public MustOverride Function indAccumDist(ByVal lIndex As Integer, ByVal lData As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afAccumDist() As Single) As Boolean
    ''' <summary>
    ''' fLimitMove is a by-value Single next to nPeriods. The single output, afAccumSwingIndex,
    ''' comes last, after the open, high, low and close inputs.
    ''' </summary>
    Public MustOverride Function indAccumulationSwingIndex(ByVal lIndex As Integer, ByVal lData As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByVal fLimitMove As Single, ByRef afAccumSwingIndex() As Single) As Boolean
    ''' <summary>
    ''' One input array yields three outputs, in the order afAroonUp, afAroonDown,
    ''' afAroonOscillator.
    ''' </summary>
    Public MustOverride Function indAroonOscillator(ByVal lIndex As Integer, ByVal lData As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afAroonUp() As Single, ByRef afAroonDown() As Single, ByRef afAroonOscillator() As Single) As Boolean
    Public MustOverride Function indBalanceOfPower(ByVal lIndex As Integer, ByVal lData As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afBalanceOfPower() As Single) As Boolean
    Public MustOverride Function indBearPower(ByVal lIndex As Integer, ByVal lData As Integer, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afBearPower() As Single) As Boolean
    ''' <summary>
    ''' nPeriods sits between the range and the arrays, and afData comes before afReference.
    ''' Reversing the two arrays compiles without complaint, since both are Single().
    ''' </summary>
    Public MustOverride Function indBeta(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByVal nPeriods As Integer, ByRef afData() As Single, ByRef afReference() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' Outputs run afUpper, afMiddle, afBandWidth, afLower, while indStandardErrorBands orders its
    ''' bands lower first. fDeviations is a Single, so fractional multiples can be passed.
    ''' </summary>
    Public MustOverride Function indBollingerBands(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single, ByRef afUpper() As Single, ByRef afMiddle() As Single, ByRef afBandWidth() As Single, ByRef afLower() As Single) As Boolean
    Public MustOverride Function indBullPower(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indCCI(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' nPeriods comes before the arrays here, unlike indChaikinVolatility two entries below, which
    ''' takes it after its arrays.
    ''' </summary>
    Public MustOverride Function indChaikinMoneyFlow(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByVal nPeriods As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indChaikinOsc(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indChaikinVolatility(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' Uses the same periods-before-data order as indBeta and indChaikinMoneyFlow.
    ''' </summary>
    Public MustOverride Function indChandeMomentumOscillator(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByVal nPeriods As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indChoppiness(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indCoSine(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indCoSineH(ByVal nStartIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' lStart and lEnd are Integer despite their prefix. indCorrelation and
    ''' indCorrelationNormalized have this exact signature, so switching among the three changes
    ''' only the method name.
    ''' </summary>
    Public MustOverride Function indCoVariance(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData1() As Single, ByRef afData2() As Single, ByVal nPeriods As Integer, ByRef afValues() As Single) As Boolean
    ''' <summary>
    ''' Mixes the Double parameters dMargin and dPriceFactor with a Single fCommission. Passing a
    ''' Double for fCommission is a narrowing conversion that Option Strict On rejects.
    ''' </summary>
    Public MustOverride Function indCommoditySelectionIndex(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal dMargin As Double, ByVal dPriceFactor As Double, ByVal nPeriods As Integer, ByVal fCommission As Single, ByRef afCSI() As Single) As Boolean
    Public MustOverride Function indCorrelation(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData1() As Single, ByRef afData2() As Single, ByVal nPeriods As Integer, ByRef afValues() As Single) As Boolean
    Public MustOverride Function indCorrelationNormalized(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData1() As Single, ByRef afData2() As Single, ByVal nPeriods As Integer, ByRef afValues() As Single) As Boolean
    Public MustOverride Function indCumulativeSum(ByVal nStartIDX As Integer, ByVal nEndIDX As Integer, ByRef afData() As Single, ByRef afCumulativeSum() As Single) As Boolean
    Public MustOverride Function indDetrendedPriceOscillator(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afDPO() As Single) As Boolean
    Public MustOverride Function indDirectionalIndexMinus(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByVal nPeriods As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afDImi() As Single) As Boolean
    Public MustOverride Function indDirectionalIndexPlus(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByVal nPeriods As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afDIpl() As Single) As Boolean
    ''' <summary>
    ''' nOffset is a by-value Integer passed after nPeriods. The two outputs come afDCUp first, then
    ''' afDCDn.
    ''' </summary>
    Public MustOverride Function indDonchianChannels(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer, ByRef afDCUp() As Single, ByRef afDCDn() As Single) As Boolean
    Public MustOverride Function indEaseOfMovement(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afVolume() As Single, ByVal nPeriods As Integer, ByRef afEOM() As Single) As Boolean
    ''' <summary>
    ''' The bounds are named nLowerBound and nUpperBound and the output fResult, yet the argument
    ''' order (range, data, periods, output) matches indSimpleMovAvg. The same call arguments
    ''' therefore fit both, as they also fit indWeightedMovAvg, indTriangularMovingAverage and
    ''' indZeroLagExponentialMovingAverage.
    ''' </summary>
    Public MustOverride Function indExpMovAvg(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef fResult() As Single) As Boolean
    Public MustOverride Function indExponential(ByVal nStartIDX As Integer, ByVal nEndIDX As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indForceIndex(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afFOR() As Single) As Boolean
    ''' <summary>
    ''' Both period counts come before the data array, and two outputs follow: afFOS, then afTrig.
    ''' </summary>
    Public MustOverride Function indForecastOscillator(ByVal nBegIdx As Integer, ByVal nEndIdx As Integer, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afData() As Single, ByRef afFOS() As Single, ByRef afTrig() As Single) As Boolean
    Public MustOverride Function indFracPortion(ByVal nStartIDX As Integer, ByVal nEndIDX As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' Six by-value settings follow the four price arrays: nPeriods, fValue, enuUnits, nATRPeriods,
    ''' bGapUp and bPercentIsPrice. The two Boolean flags are adjacent, so a positional call that
    ''' swaps them still compiles.
    ''' </summary>
    Public MustOverride Function indGapCounter(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, ByVal nATRPeriods As Integer, ByVal bGapUp As Boolean, ByVal bPercentIsPrice As Boolean, ByRef afGap() As Single) As Boolean
    Public MustOverride Function indHighestHigh(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afHighestHigh() As Single) As Boolean
    ''' <summary>
    ''' Takes no period count, only the range, afData and the output afHistIV.
    ''' </summary>
    Public MustOverride Function indHistoricalVolatility(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afData() As Single, ByRef afHistIV() As Single) As Boolean
    ''' <summary>
    ''' nStdDevs is an Integer, whereas indBollingerBands takes its deviations as the Single
    ''' fDeviations, so no fractional value can be passed here.
    ''' </summary>
    Public MustOverride Function indInertia(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByVal nRVIPeriods As Integer, ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer, ByRef afInertia() As Single) As Boolean
    ''' <summary>
    ''' This is the only function here whose output is Integer() (anResult). Because the parameter
    ''' is ByRef, the caller must pass an Integer() variable; a Single() variable will not bind to
    ''' it.
    ''' </summary>
    Public MustOverride Function indInteger(ByVal nStartIDX As Integer, ByVal nEndIDX As Integer, ByRef afData() As Single, ByRef anResult() As Integer) As Boolean
    Public MustOverride Function indKeltnerChannel(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
    ''' <summary>
    ''' nPeriods comes before the four input arrays, and the outputs follow in the order afKVO,
    ''' afKVOTrigger.
    ''' </summary>
    Public MustOverride Function indKlingerOscillator(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByVal nPeriods As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afKVO() As Single, ByRef afKVOTrigger() As Single) As Boolean
    Public MustOverride Function indLinearRegressionCurve(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afLinearRegressionCurve() As Single) As Boolean
    Public MustOverride Function indLinearRegressionLine(ByVal nStartIndex As Integer, ByVal nStopIndex As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afLinearRegressionLine() As Single) As Boolean
    ''' <summary>
    ''' nPeriods precedes afData, unlike indLinearRegressionCurve and indLinearRegressionLine just
    ''' above. It also fills two outputs, afRetval then afOutputData.
    ''' </summary>
    Public MustOverride Function indLinearRegressionSlope(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData() As Single, ByRef afRetval() As Single, ByRef afOutputData() As Single) As Boolean
    ''' <summary>
    ''' Three by-value Integer period counts follow afData: nPeriods, nMAPeriods1, nMAPeriods2.
    ''' Nothing but their position tells them apart in a call.
    ''' </summary>
    Public MustOverride Function indLinearRegressionSlopeHistogram(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer, ByRef afRetval() As Single) As Boolean
    Public MustOverride Function indLog(ByVal nStartIDX As Integer, ByVal nEndIDX As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indLog10(ByVal nStartIDX As Integer, ByVal nEndIDX As Integer, ByRef afData() As Single, ByRef afResult() As Single) As Boolean
    ''' <summary>
    ''' Has the same argument order as indHighestHigh, so the same range, data and period variables
    ''' can be passed to both.
    ''' </summary>
    Public MustOverride Function indLowestLow(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afRetval() As Single) As Boolean
    ''' <summary>
    ''' Two period counts follow afData. indMACDHistogram below adds a third, nPeriods3, before its
    ''' output.
    ''' </summary>
    Public MustOverride Function indMACD(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afRetval() As Single) As Boolean
    Public MustOverride Function indMACDHistogram(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer, ByRef afRetval() As Single) As Boolean
    ''' <summary>
    ''' nLookBack follows nPeriods; both are Integer and passed by value.
    ''' </summary>
    Public MustOverride Function indMACrossOverCount(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer, ByRef afRetval() As Single) As Boolean
    ''' <summary>
    ''' Unlike every other function here, the range is not an input. nStart and nNumUsed are ByRef,
    ''' so the override can report them back, and the data comes from oDP rather than from caller
    ''' arrays. A caller should therefore read both values after a True result before indexing
    ''' afResult.
    ''' </summary>
    Public MustOverride Function indMarketBreadth(ByVal nIndicator As enuMarketBreadthIndicator, ByVal nExchange As enuMarketBreadthExchange, ByVal oDP As CNSDPBase, ByRef afResult() As Single, ByRef nStart As Integer, ByRef nNumUsed As Integer) As Boolean
    Public MustOverride Function indMarketFacilitationIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afVolume() As Single, ByRef afRetval() As Single) As Boolean
    Public MustOverride Function indMassIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afRetval() As Single) As Boolean
    Public MustOverride Function indMedianPrice(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afRetval() As Single) As Boolean
    ''' <summary>
    ''' nPeriods comes before afData, as in indMode and indSummation, and the results go to afNew.
    ''' </summary>
    Public MustOverride Function indMidPoint(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByVal nPeriods As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    ''' <summary>
    ''' nType is a plain Integer with no enumeration, so any value compiles; what each value selects
    ''' is up to the override.
    ''' </summary>
    Public MustOverride Function indMode(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByVal nPeriods As Integer, ByVal nType As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    Public MustOverride Function indMomentum(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afRetval() As Single) As Boolean
    Public MustOverride Function indMoneyFlowIndex(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByVal nPeriods As Integer, ByRef fResult() As Single) As Boolean
    Public MustOverride Function indMovingAverageAdaptive(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afData() As Single, ByVal nFastPeriods As Integer, ByVal nSlowPeriods As Integer, ByVal nEffPeriods As Integer, ByRef fResult() As Single) As Boolean
    ''' <summary>
    ''' The outputs fHigh and fLow are declared Single() despite their scalar-style names. fPctAbove
    ''' and fPctBelow are separate parameters, so the two sides can take different percentages.
    ''' </summary>
    Public MustOverride Function indMovingAverageEnvelope(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByVal nPeriods As Integer, ByVal nOffset As Integer, ByVal fPctAbove As Single, ByVal fPctBelow As Single, ByRef fHigh() As Single, ByRef fLow() As Single) As Boolean
    ''' <summary>
    ''' Returns the result array instead of a Boolean, so it has no False value to signal failure.
    ''' nStart, nCount and nDaysBack all come before afData, and the caller must keep the returned
    ''' array, because no output parameter receives it.
    ''' </summary>
    Public MustOverride Function indMovingMaximum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nDaysBack As Integer, ByRef afData() As Single) As Single()
    ''' <summary>
    ''' Mirrors indMovingMaximum: it takes the same parameters and also returns its array.
    ''' </summary>
    Public MustOverride Function indMovingMinimum(ByVal nStart As Integer, ByVal nCount As Integer, ByVal nDaysBack As Integer, ByRef afData() As Single) As Single()
    Public MustOverride Function indNegVolumeIndex(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afReturn() As Single) As Boolean
    Public MustOverride Function indOnBalanceVol(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afReturn() As Single) As Boolean
    ''' <summary>
    ''' fSARStep and fSARMax are by-value Single values, placed after the three price arrays and
    ''' before afReturn.
    ''' </summary>
    Public MustOverride Function indParabolicSAR(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal fSARStep As Single, ByVal fSARMax As Single, ByRef afReturn() As Single) As Boolean
    Public MustOverride Function indPercentageVolumeOscillator(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afVolume() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afReturn() As Single) As Boolean
    Public MustOverride Function indPosVolumeIndex(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afClose() As Single, ByRef afVolume() As Single, ByRef afReturn() As Single) As Boolean
    ''' <summary>
    ''' A single fPercent serves both bands, unlike the separate fPctAbove and fPctBelow of
    ''' indMovingAverageEnvelope.
    ''' </summary>
    Public MustOverride Function indPriceEnvelopes(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByVal nPeriods As Integer, ByVal fPercent As Single, ByRef afBandUpper() As Single, ByRef afBandLower() As Single) As Boolean
    Public MustOverride Function indPriceOscillator(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afReturn() As Single) As Boolean
    Public MustOverride Function indPriceRateOfChange(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afReturn() As Single) As Boolean
    ''' <summary>
    ''' dblExponent is a Double placed before afData; a Single exponent widens to it implicitly.
    ''' </summary>
    Public MustOverride Function indRaiseToPower(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByVal dblExponent As Double, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    ''' <summary>
    ''' nLBMin and nLBMax are by-value Integer settings. Three outputs follow, in the order
    ''' afRWHigh, afRWLow, afValues.
    ''' </summary>
    Public MustOverride Function indRandomWalk(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nLBMin As Integer, ByVal nLBMax As Integer, ByRef afRWHigh() As Single, ByRef afRWLow() As Single, ByRef afValues() As Single) As Boolean
    Public MustOverride Function indRelStrengthIndex(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afValues() As Single) As Boolean
    ''' <summary>
    ''' nUnit is typed enuUnitType, while indGapCounter takes enuPriceUnit; these are distinct
    ''' enumerations. afData precedes afReference, as in indBeta.
    ''' </summary>
    Public MustOverride Function indRelativeStrength(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByVal nPeriods As Integer, ByVal nUnit As enuUnitType, ByRef afData() As Single, ByRef afReference() As Single, ByRef afReturn() As Single) As Boolean
    ''' <summary>
    ''' Takes two period counts, nPeriods and lStdDevPeriods, both Integer despite the second one's
    ''' prefix.
    ''' </summary>
    Public MustOverride Function indRelativeVolatilityIndex(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByVal lStdDevPeriods As Integer, ByRef afValues() As Single) As Boolean
    Public MustOverride Function indRoundTheArray(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    Public MustOverride Function indRunningAveragePrice(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData() As Single, ByRef afValues() As Single) As Boolean
    Public MustOverride Function indSimpleMovAvg(ByVal nStartIndex As Integer, ByVal nEndIndex As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afResult() As Single) As Boolean
    Public MustOverride Function indSine(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    Public MustOverride Function indSineH(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    Public MustOverride Function indSquareRoot(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    ''' <summary>
    ''' Three Integer settings (nLRPeriods, nSmoothingPeriods, nOffset) precede the outputs. Those
    ''' run afChannelLower, afMid, afUpper, the reverse of the upper-first order in
    ''' indBollingerBands.
    ''' </summary>
    Public MustOverride Function indStandardErrorBands(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData() As Single, ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer, ByRef afChannelLower() As Single, ByRef afMid() As Single, ByRef afUpper() As Single) As Boolean
    Public MustOverride Function indStdDev(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afValues() As Single) As Boolean
    ''' <summary>
    ''' The period counts come in the order nPeriodK, nPeriodKslow, nPeriodD, but the outputs come
    ''' afD first and afKslow second. The output order therefore does not follow the parameter
    ''' order.
    ''' </summary>
    Public MustOverride Function indStochastic(ByVal lStart As Integer, ByVal lEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer, ByRef afD() As Single, ByRef afKslow() As Single) As Boolean
    Public MustOverride Function indSummation(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByVal nPeriods As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    Public MustOverride Function indTan(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    Public MustOverride Function indTanH(ByVal nFirstIdx As Integer, ByVal nLastIdx As Integer, ByRef afData() As Single, ByRef afNew() As Single) As Boolean
    ''' <summary>
    ''' nPeriods comes before afData here, although indLinearRegressionCurve and
    ''' indLinearRegressionLine take it after their data.
    ''' </summary>
    Public MustOverride Function indTimeSeriesForecast(ByVal nStart As Integer, ByVal nEnd As Integer, ByVal nPeriods As Integer, ByRef afData() As Single, ByRef afTimeSeriesForecast() As Single) As Boolean
    ''' <summary>
    ''' nPeriods1 and nPeriods2 come after the three price arrays and before the output.
    ''' </summary>
    Public MustOverride Function indTradingChannelIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afTradingChannelIndex() As Single) As Boolean
    Public MustOverride Function indTradingRange(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afTradingRange() As Single) As Boolean
    Public MustOverride Function indTradingRangeToClose(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afTradingRangeToClose() As Single) As Boolean
    Public MustOverride Function indTrendIntensityIndex(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afTrendIntensityIndex() As Single) As Boolean
    Public MustOverride Function indTriangularMovingAverage(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef fResults() As Single) As Boolean
    ''' <summary>
    ''' indTrixMomentum, next, has an identical signature apart from the name of its output.
    ''' </summary>
    Public MustOverride Function indTrix(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afTripleExponentialAverage() As Single) As Boolean
    Public MustOverride Function indTrixMomentum(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afTrixMomentum() As Single) As Boolean
    Public MustOverride Function indTypicalPrice(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afTypicalPrice() As Single) As Boolean
    ''' <summary>
    ''' Three period counts follow the high, low and close arrays, in the order nPeriods1,
    ''' nPeriods2, nPeriods3.
    ''' </summary>
    Public MustOverride Function indUltimateOscillator(ByVal nStart As Integer, ByVal nEnd As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer, ByRef afUltimateOscillator() As Single) As Boolean
    ''' <summary>
    ''' From here through indWildersVolatility, the range pair is named nBar and nBars, but it holds
    ''' the same first two positions that the range takes in the other functions.
    ''' </summary>
    Public MustOverride Function indVerticalHorizontalFilter(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef afVHF() As Single) As Boolean
    ''' <summary>
    ''' Takes all five open, high, low, close and volume arrays. nCalculationSource is a plain
    ''' Integer after nPeriods, and what its values select is up to the override.
    ''' </summary>
    Public MustOverride Function indVolAccumulation(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, ByVal nPeriods As Integer, ByVal nCalculationSource As Integer, ByRef afVACC() As Single) As Boolean
    Public MustOverride Function indVolOsc(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afVOSC() As Single) As Boolean
    Public MustOverride Function indVolatilityBreakout(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afOpen() As Single, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afVTY_BREAK() As Single) As Boolean
    ''' <summary>
    ''' fRange is a by-value Single. Three outputs follow, in the order afVTYB_UPPER, afVTYB_LOWER,
    ''' afRangeValues.
    ''' </summary>
    Public MustOverride Function indVolatilityBreakoutRange(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByVal fRange As Single, ByRef afVTYB_UPPER() As Single, ByRef afVTYB_LOWER() As Single, ByRef afRangeValues() As Single) As Boolean
    Public MustOverride Function indVolatilityPriceRatio(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afVTY_PRICE() As Single) As Boolean
    Public MustOverride Function indVolatilityRatio(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afVTY_RATIO() As Single) As Boolean
    Public MustOverride Function indVolumePriceTrend(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afClose() As Single, ByRef afVolume() As Single, ByVal nPeriods As Integer, ByRef afVPTR() As Single) As Boolean
    Public MustOverride Function indWeightedClose(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afWCLOSE() As Single) As Boolean
    Public MustOverride Function indWeightedMovAvg(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef fResult() As Single) As Boolean
    ''' <summary>
    ''' Takes the high, low and close arrays with nPeriods and writes a single output, afATR.
    ''' </summary>
    Public MustOverride Function indWildersVolatility(ByVal nBar As Integer, ByVal nBars As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afATR() As Single) As Boolean
    ''' <summary>
    ''' Its second range parameter is named nCount, where most functions name an end index, so
    ''' callers must pass whatever the overriding library expects in that position.
    ''' </summary>
    Public MustOverride Function indWillR(ByVal nStart As Integer, ByVal nCount As Integer, ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByVal nPeriods As Integer, ByRef afOutput() As Single) As Boolean
    ''' <summary>
    ''' Has the same range, data, periods and output shape as indExpMovAvg and indSimpleMovAvg.
    ''' </summary>
    Public MustOverride Function indZeroLagExponentialMovingAverage(ByVal nLowerBound As Integer, ByVal nUpperBound As Integer, ByRef afData() As Single, ByVal nPeriods As Integer, ByRef fResult() As Single) As Boolean

End Class
