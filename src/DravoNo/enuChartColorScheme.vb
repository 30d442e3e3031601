' Chart color schemes numbered from 1 to 6.
Imports System.Runtime.InteropServices
<Guid("D59DB9FE-1BF1-4718-A879-38227A800D1C")> _
Public Enum enuChartColorScheme
    enuChartColorSchemeCustom = 1
    enuChartColorSchemeNormal
    enuChartColorSchemeGrey
    enuChartColorSchemeReversed
    enuChartColorSchemeClasssicOT
    enuChartColorSchemeBlackWhite
    ''' <summary>
    ''' Equals BlackWhite (6) as the upper bound, so it must move to any scheme added after it.
    ''' </summary>
    enuChartColorLast = enuChartColorSchemeBlackWhite
End Enum
