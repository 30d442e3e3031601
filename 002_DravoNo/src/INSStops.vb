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

    ''' <summary>
    ''' What a stop's CalculateExit reports: the current and next loss/profit levels, the bar it
    ''' exits on (or the bar to test on the way in), whether it is active, and from which bar.
    ''' </summary>
    <Guid(TypeExitInfo_GUID)> _
    Structure TypeExitInfo
        Dim nExitBar As Integer
        Dim nActiveBar As Integer
        Dim bActive As Boolean
        Dim bDirection As Boolean
        Dim nSigExit As enuStops
        Dim fThreshold As Single
        Dim fCurrentLossLevel As Single
        Dim fCurrentProfitLevel As Single
        Dim fNextLossLevel As Single
        Dim fNextProfitLevel As Single
    End Structure

End Interface
