Imports System.Runtime.InteropServices

<Guid(ITradePlan_GUID)> _
Public Interface ITradePlan

    <Guid(enuEntryType_GUID)> _
    Enum enuEntryType
        etNet = 0
        Longs = 1
        Shorts = 2
    End Enum

    ''' <summary>What a symbol's trade plans stand at, for the chart to draw.</summary>
    <Guid(TypeTradePlanState_GUID)> _
    Structure TypeTradePlanState
        Dim bActive As Boolean
    End Structure

End Interface
