Imports System.Runtime.InteropServices

<Guid(INSStopsGUID)> _
Public Interface INSStops

    ''' <summary>Which price a stop measures its distance from.</summary>
    <Guid(enuEntryCalcOptions_GUID)> _
    Enum enuEntryCalcOptions
        enuUseEntry = 0
        enuUseClose = 1
        enuUseHighLow = 2
        enuUseOpen = 3
        ' Names the other parts use for the members above
        ecClose = enuUseClose
        enuClose = enuUseClose
        ecEntry = enuUseEntry
        enuEntryPrice = enuUseEntry
        EntryCalcOption_EntryLevel = enuUseEntry
        ecHighLow = enuUseHighLow
        ecOpen = enuUseOpen
        CalculateAtTradeStepOpen = enuUseOpen
    End Enum

End Interface
