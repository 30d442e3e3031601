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
    End Enum

End Interface
