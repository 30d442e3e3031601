' Data-period calculation types, numbered from 1 to 12 in declaration order.
Imports System.Runtime.InteropServices
<Guid("99869EC3-327C-47D7-BDED-D14CCAECCE4E")> _
Public Enum enuDPCalculationType
    enuDPCalculationTypeVolatility = 1
    enuDPCalculationTypeTrendLines
    enuDPCalculationTypePivotPoints
    enuDPCalculationTypeMedian
    enuDPCalculationTypeSimpleMovAvg
    enuDPCalculationTypeCOTNetLongData
    enuDPCalculationTypePointAndFigure
    enuDPCalculationSWLevels
    enuDPCalculationEquityCurve
    enuDPCalculationOptionPLCurve
    enuDPCalculationWildersPivots
    enuDPCalculationDynamicTarget 'VT-2531
    ' Names the other parts use for the members above
    Volatility = enuDPCalculationTypeVolatility
    ''' <summary>
    ''' Volatility, enuVolatility and ImpliedVolatility all equal 1, the same as the first member. A
    ''' Select Case on this enum therefore cannot tell them apart, and the first matching Case wins.
    ''' </summary>
    enuVolatility = enuDPCalculationTypeVolatility
    ImpliedVolatility = enuDPCalculationTypeVolatility
    ''' <summary>
    ''' This is another name for the option P/L curve type, value 10.
    ''' </summary>
    enuDPCalcTypeOptionProfileLossCurvesPTF = enuDPCalculationOptionPLCurve
End Enum
