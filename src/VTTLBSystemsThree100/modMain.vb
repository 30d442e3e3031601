''' <summary>
''' Holds the log file name and nine pairs of class and interface GUID strings: one pair for the
''' main pattern class and one for each rule type (candle, Fibonacci, gap, saucer, volume,
''' trendline, consolidation and support/resistance).
''' </summary>
Module modMain

    ''' <summary>
    ''' A bare file name with no directory part.
    ''' </summary>
    Public Const LOGFILE = "VelmeVik.log"

    '---------------------------------------------------------------------------
    ' Contants for Pattern Library Rules
    '---------------------------------------------------------------------------
    ' Main Pattern Class

    Friend Const CPatternsLibClassId = "FB28CC94-8A94-407C-9905-E5214A665369"
    ''' <summary>
    ''' Because these constants are Friend, code outside this assembly cannot see them.
    ''' </summary>
    Friend Const CPatternsLibInterfaceId = "5B147595-F7C9-430F-AE77-088D76E8FB5E"

    ' Candles

    Friend Const CPatternCandleClassId = "E17DD0E0-D7C0-4ECF-B49B-367E7486F269"
    Friend Const CPatternCandleInterfaceId = "B34F9C0B-69DC-4315-ADCC-1E376E111B66"

    ' Fibonacci

    Friend Const CPatternFibonacciClassId = "D3276063-D827-4038-A0DE-84E5C10031D4"
    Friend Const CPatternFibonacciInterfaceId = "5C87DA58-7CC7-428D-9290-6EF5B57A3FD1"

    ' Gap Patterns

    Friend Const CPatternGapClassId = "DB8A816A-D924-449D-B819-27ACEDBCF72A"
    Friend Const CPatternGapInterfaceId = "8A42526E-F5DD-4652-93C4-EC7D703941F4"

    ' Saucer Patterns

    Friend Const CPatternSaucerClassId = "3F8BA86C-D7D7-46DB-BF76-89871CAD91D3"
    ''' <summary>
    ''' Each rule keeps separate class and interface identifier strings, which are distinct values.
    ''' </summary>
    Friend Const CPatternSaucerInterfaceId = "6AD720C0-A958-4799-90CF-1859671A94F6"

    ' Volume Spikes

    Friend Const CPatternVolumeClassId = "018FE0A7-462F-42DA-9F56-6898A549F214"
    Friend Const CPatternVolumeInterfaceId = "D7435AE9-BB9E-48C1-BEEE-F47BCB0EC4FC"

    ' Trendline Breaks

    Friend Const CPatternTrendlinesClassId = "E5306297-B7E8-443A-8ED1-04910743D4F7"
    Friend Const CPatternTrendlinesInterfaceId = "0A16B37E-CB65-413D-BE1C-A7635DACF8E0"

    ' Consolidations

    Friend Const CPatternConsolidationsClassId = "799EEEC8-6019-4338-BD2D-640B7DD687FF"
    Friend Const CPatternConsolidationsInterfaceId = "4F07D935-D4E3-43F1-BBE9-A062F18525DC"

    ' Support/Resistance

    Friend Const CPatternSupportResistanceClassId = "F6662B74-C079-4B60-8BEE-9697BC12D3D2"
    ''' <summary>
    ''' Any new rule follows the same ClassId and InterfaceId naming and needs its own GUID strings.
    ''' </summary>
    Friend Const CPatternSupportResistanceInterfaceId = "472460B1-920F-4073-A9A4-E2E96F5C8788"
End Module
