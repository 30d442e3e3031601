''' <summary>
''' What the trade plan engine shares: the licence broker its jobs ask (handed on by the program's
''' start), the templates cached by the first trade plan manager, and the database engine that
''' opens the template files.
''' </summary>
Public Module modTradePlanEngine

    ''' <summary>The program's licence and entitlement broker (the start hands it on).</summary>
    Public goSecurity As VTVotingEngine100.CSecurity

    ''' <summary>The templates by name, filled from the template files by the first manager's Initialize.</summary>
    Public gcolTemplates As SortedList(Of String, DravoNo.ITradePlanTemplate)

    ''' <summary>Opens and creates the template files (.ott).</summary>
    Public goDBEngine As dao.DBEngine = New dao.DBEngineClass

    ''' <summary>The language library the script editors load.</summary>
    Friend ReadOnly msLanguageDll() As String = {"\Dlls\VTLanguage100.dll"}

    ''' <summary>The chart template's section and item that hold the colour of the trade plan markers.</summary>
    Friend Const CHART_OPTIONS As String = "Chart Options"
    Friend Const COLOR_TPMARKERS_BROKERAGE As String = "TP Markers Brokerage"

    ''' <summary>Opaque black and white as the charts take colours (alpha, red, green, blue).</summary>
    Friend Enum enuColors
        genuBlack = &HFF000000
        genuWhite = &HFFFFFFFF
    End Enum

End Module
