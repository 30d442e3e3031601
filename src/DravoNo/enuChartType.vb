Imports System.Runtime.InteropServices
<Guid("821AB140-350A-4E8D-8268-659DD623F5B6")> _
Public Enum enuChartType
    ''' <summary>
    ''' Bar is 0 and the default, and Auto is 3.
    ''' </summary>
    enuChartTypeBar
    enuChartTypeCandle
    enuChartTypeLine
    enuChartTypeAuto 'a Candle Chart (with volume) is used whenever bar-high-low-close are distinct from close-only values, a line chart otherwise.
End Enum
