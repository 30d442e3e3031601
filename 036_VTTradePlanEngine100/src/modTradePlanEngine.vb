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

End Module
