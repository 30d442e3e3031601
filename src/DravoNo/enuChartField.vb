Imports System.Runtime.InteropServices
<Guid("BE92379B-B695-4357-A642-293CCA218B7E")> _
Public Enum enuChartField
    ''' <summary>
    ''' None is -1 so that 0 can stand for Open.
    ''' </summary>
    enuChartFieldNone = -1
    ''' <summary>
    ''' Values 0 to 33 run without gaps, so a loop from Open to LastField visits every field.
    ''' </summary>
    enuChartFieldOpen = 0
    enuChartFieldHigh = 1
    enuChartFieldLow = 2
    enuChartFieldLast = 3
    enuChartFieldPrevClose = 4
    enuChartFieldVolume = 5
    enuChartFieldOpenInt = 6 'VT-2674, Some charts use Open Interest instead of Volume
    enuChartFieldNet = 7
    enuChartFieldNetPct = 8
    enuChartField52WeekHigh = 9 'old OT fields represented as closing values
    enuChartField52WeekLow = 10
    enuChartFieldTradeTime = 11
    enuChartFieldTradeSize = 12
    enuChartFieldBidIndicator = 13
    enuChartFieldBid = 14
    enuChartFieldAsk = 15
    enuChartFieldBidSize = 16
    enuChartFieldAskSize = 17 'old OT fields required to analyze bars
    enuChartFieldBidExchange = 18
    enuChartFieldAskExchange = 19
    enuChartFieldBarOpen = 20
    enuChartFieldBarHigh = 21 'VT-5536: BarHigh old 15
    enuChartFieldBarLow = 22 'VT-5536: BarLow  old 16
    enuChartFieldBarClose = 23 'VT-5536: BarVal old 17
    enuChartFieldBarPrevClose = 24
    enuChartFieldBarVolume = 25
    enuChartFieldBarNet = 26
    enuChartFieldBarNetPct = 27 'VT-8291
    enuChartFieldSymbol = 28
    enuChartFieldCountry = 29
    enuChartFieldExchange = 30
    enuChartFieldType = 31
    enuChartFieldClose = 32
    enuChartFieldBarEnds = 33
    ''' <summary>
    ''' LastField equals BarEnds (33) and marks the upper bound, so a new field must update it.
    ''' </summary>
    enuChartFieldLastField = 33
End Enum
