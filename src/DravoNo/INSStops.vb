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
        useDefault = enuUseEntry
        ' Members the other parts use that this list lacked
        UseSpecifiedStopPrice = 4
    End Enum

    ''' <summary>
    ''' Exit codes beside the stop codes of DravoNo.enuStops that TypeExitInfo.nSigExit carries.
    ''' STOPS_NO_TESTING takes the next code past them, so no stop is mistaken for it.
    ''' </summary>
    Enum enuStops
        STOPS_NO_TESTING = &H200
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
        Dim nSigExit As DravoNo.enuStops
        Dim fThreshold As Single
        Dim fCurrentLossLevel As Single
        Dim fCurrentProfitLevel As Single
        Dim fNextLossLevel As Single
        Dim fNextProfitLevel As Single
    End Structure

End Interface
