' Declares only constants, so it keeps no state and needs no call order: a log file name, plus a
' pair of GUID-format strings for each pattern kind, named as class and interface identifiers.
Option Strict Off
Option Explicit On

Module modMain
    ''' <summary>
    ''' Public, unlike the identifier constants below, so code outside this assembly can also see
    ''' the log file name; it is a bare file name with no directory part.
    ''' </summary>
    Public Const LOGFILE As String = "VelmeVik.log"

    ''' <summary>
    ''' Friend keeps these identifiers inside this assembly; each is bare GUID text with no
    ''' surrounding braces.
    ''' </summary>
    Friend Const CPatternsLibClassId As String = "FB28CC94-8A94-407C-9905-E5214A665369"
    Friend Const CPatternsLibInterfaceId As String = "5B147595-F7C9-430F-AE77-088D76E8FB5E"


    Friend Const CPatternCandleClassId As String = "E17DD0E0-D7C0-4ECF-B49B-367E7486F269"
    Friend Const CPatternCandleInterfaceId As String = "B34F9C0B-69DC-4315-ADCC-1E376E111B66"


    Friend Const CPatternFibonacciClassId As String = "D3276063-D827-4038-A0DE-84E5C10031D4"
    Friend Const CPatternFibonacciInterfaceId As String = "5C87DA58-7CC7-428D-9290-6EF5B57A3FD1"

    Friend Const CPatternGapClassId As String = "DB8A816A-D924-449D-B819-27ACEDBCF72A"
    Friend Const CPatternGapInterfaceId As String = "8A42526E-F5DD-4652-93C4-EC7D703941F4"

    Friend Const CPatternSaucerClassId As String = "3F8BA86C-D7D7-46DB-BF76-89871CAD91D3"
    Friend Const CPatternSaucerInterfaceId As String = "6AD720C0-A958-4799-90CF-1859671A94F6"

    Friend Const CPatternVolumeClassId As String = "018FE0A7-462F-42DA-9F56-6898A549F214"
    Friend Const CPatternVolumeInterfaceId As String = "D7435AE9-BB9E-48C1-BEEE-F47BCB0EC4FC"

    Friend Const CPatternTrendlinesClassId As String = "E5306297-B7E8-443A-8ED1-04910743D4F7"
    Friend Const CPatternTrendlinesInterfaceId As String = "0A16B37E-CB65-413D-BE1C-A7635DACF8E0"

    Friend Const CPatternConsolidationsClassId As String = "799EEEC8-6019-4338-BD2D-640B7DD687FF"
    Friend Const CPatternConsolidationsInterfaceId As String = "4F07D935-D4E3-43F1-BBE9-A062F18525DC"

    ''' <summary>
    ''' The support and resistance pair follows the same layout and closes the list of nine class
    ''' and interface pairs.
    ''' </summary>
    Friend Const CPatternSupportResistanceClassId As String = "F6662B74-C079-4B60-8BEE-9697BC12D3D2"
    Friend Const CPatternSupportResistanceInterfaceId As String = "472460B1-920F-4073-A9A4-E2E96F5C8788"
End Module
